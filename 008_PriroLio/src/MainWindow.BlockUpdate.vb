' Fills the current block record, blockObject(block_count), from the block dialog and then draws
' it. The clicked screen point gives the block's position, and the chosen shape (cuboid, vertical
' or horizontal cylinder, regular or irregular polygon) decides which inputs are read. For each
' shape except the irregular polygon, the height is clipped so the block does not rise above the
' room, and a bounding rectangle is worked out in the common unit of returntofeetindex. That
' rectangle is scaled to screen units and passed to createBlockObject, and the gObject it leaves
' behind is stored as the block's graphic. Option Strict Off lets the text box strings be assigned
' straight into numeric fields.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicsSurface
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Welvoro.RSFLib
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Text boxes and unit combo boxes for the cuboid's size and base height; each unit combo's
    ''' SelectedIndex is stored beside its value.
    ''' </summary>
    Friend WithEvents blockYUnit As System.Windows.Forms.ComboBox
    Friend WithEvents blockYDist As System.Windows.Forms.TextBox
    Friend WithEvents blockZUnit As System.Windows.Forms.ComboBox
    Friend WithEvents blockXUnit As System.Windows.Forms.ComboBox
    Friend WithEvents blockHghUnit As System.Windows.Forms.ComboBox
    Friend WithEvents blockHgh As System.Windows.Forms.TextBox
    Friend WithEvents blockWidUnit As System.Windows.Forms.ComboBox
    Friend WithEvents blockWid As System.Windows.Forms.TextBox
    Friend WithEvents blockLen As System.Windows.Forms.TextBox
    Friend WithEvents blockLenUnit As System.Windows.Forms.ComboBox
#End Region
#Region "Block Variables"

    'local Block variable
    Dim create_bl_loc As Integer
    ''' <summary>
    ''' Parallel per-vertex arrays for an irregular polygon; index b holds vertex b's coordinates,
    ''' and the matching irreg*u array holds its unit index. They must hold at least as many entries
    ''' as createirregList has items before blockUpdate runs.
    ''' </summary>
    Dim irregx() As Double
    Dim irregy() As Double
    Dim irregz() As Double
    ''' <summary>
    ''' Unit indices for the irregx/irregy/irregz entries at the same index; these pick the scale
    ''' factor applied when the polygon is moved.
    ''' </summary>
    Dim irregxu() As Integer
    Dim irregyu() As Integer
    Dim irregzu() As Integer

    ''' <summary>
    ''' cylBlock1.vert chooses a vertical cylinder, otherwise cylBlock1.plane picks the horizontal
    ''' input set: 1 reads yzplanecyl and 0 reads xyplanecyl.
    ''' </summary>
    Dim cylBlock1 As cylBlock
    Dim xyplanecyl As xycylInput
    Dim yzplanecyl As yzcylInput
#End Region


    ''' <summary>
    ''' org_x and org_y are the screen point where the block is placed. Position fields become (org
    ''' - Origin) / convertGraphLength and are then converted into the unit picked for them.
    ''' newx/newy (corner) and newx1/newy1 (extent) describe the rectangle handed to
    ''' createBlockObject.
    ''' </summary>
    Sub blockUpdate(ByVal org_x As Double, ByVal org_y As Double)

        Dim newx, newy, newx1, newy1 As Double
        Dim a, b As Integer
        Dim o, RoomHeight As Double
        ' The room height is brought into the common unit so it can be compared with each block's
        ' height plus base height.
        RoomHeight = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
        blockObject(block_count).name = blockName.Text
        blockObject(block_count).loc = blockLocation.SelectedIndex
        blockObject(block_count).type = blockType.SelectedIndex
        blockObject(block_count).new_loc = create_bl_loc
        ' The fields above are written for every shape; the type branches below only fill in the
        ' matching sub-record.
        blockObject(block_count).visibility = True

        If blockObject(block_count).type = [CType].cub Then

            blockObject(block_count).cub.length = blockLen.Text
            blockObject(block_count).cub.width = blockWid.Text
            ' o is how far the block's top would pass the room height. Example: height 10, base Y
            ' 4, room 12 gives o = 2, so the height becomes 8, converted back into its own unit.
            ' The new value is written into the text box, so the dialog shows the clipped height.
            o = returntofeetindex(blockHgh.Text, blockHghUnit.SelectedIndex) + returntofeetindex(blockYDist.Text, blockYUnit.SelectedIndex) - RoomHeight
            If o > 0 Then
                blockHgh.Text = returnUsingUnit((returntofeetindex(blockHgh.Text, blockHghUnit.SelectedIndex) - o), blockHghUnit.SelectedIndex)
            End If
            blockObject(block_count).cub.height = blockHgh.Text
            ' The click becomes a room coordinate here. Example: org_x 150, Origin_x 50 and
            ' convertGraphLength 20 give Xdist 5. It stays in the common unit until the conversion
            ' further down.
            blockObject(block_count).cub.Xdist = (org_x - Origin_x) / convertGraphLength
            blockObject(block_count).cub.Ydist = blockYDist.Text
            blockObject(block_count).cub.Zdist = (org_y - Origin_y) / convertGraphLength
            blockObject(block_count).cub.lUnit = blockLenUnit.SelectedIndex
            blockObject(block_count).cub.wUnit = blockWidUnit.SelectedIndex
            blockObject(block_count).cub.hUnit = blockHghUnit.SelectedIndex
            blockObject(block_count).cub.xUnit = blockXUnit.SelectedIndex
            blockObject(block_count).cub.yunit = blockYUnit.SelectedIndex
            blockObject(block_count).cub.zUnit = blockZUnit.SelectedIndex
            ' The rectangle corner is taken before Xdist and Zdist are converted into their chosen
            ' units. Moving these reads after that conversion would mix units in the rectangle.
            newx = blockObject(block_count).cub.Xdist
            newy = blockObject(block_count).cub.Zdist
            ' Length runs along screen x and width along screen y (the room's z axis).
            newx1 = returntofeetindex(blockObject(block_count).cub.length, blockObject(block_count).cub.lUnit)
            newy1 = returntofeetindex(blockObject(block_count).cub.width, blockObject(block_count).cub.wUnit)
            blockObject(block_count).cub.Xdist = (returnUsingUnit(blockObject(block_count).cub.Xdist, blockObject(block_count).cub.xUnit))
            blockObject(block_count).cub.Zdist = returnUsingUnit(blockObject(block_count).cub.Zdist, blockObject(block_count).cub.zUnit)

        End If

        If blockObject(block_count).type = [CType].cyl Then
            blockObject(block_count).cyl.vert = cylBlock1.vert
            blockObject(block_count).cyl.plane = cylBlock1.plane
            ' For a vertical cylinder the inputs come from the dialog's cylinder text boxes. The
            ' horizontal branches read the plane input objects instead and do not clip the height.
            If blockObject(block_count).cyl.vert Then


                ' Same height clipping as the cuboid, using the centre height blockYcent as the
                ' base.
                o = returntofeetindex(blockCylHgh.Text, blockCylHghUnit.SelectedIndex) + returntofeetindex(blockYcent.Text, blockYCentUnit.SelectedIndex) - RoomHeight
                If o > 0 Then
                    blockCylHgh.Text = returnUsingUnit((returntofeetindex(blockCylHgh.Text, blockCylHghUnit.SelectedIndex) - o), blockCylHghUnit.SelectedIndex)
                End If
                blockObject(block_count).cyl.height = blockCylHgh.Text

                blockObject(block_count).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
                blockObject(block_count).cyl.Ycent = blockYcent.Text
                blockObject(block_count).cyl.zcent = (org_y - Origin_y) / convertGraphLength
                blockObject(block_count).cyl.Rad = blockRad.Text

                blockObject(block_count).cyl.hUnit = blockCylHghUnit.SelectedIndex
                blockObject(block_count).cyl.xUnit = blockXcentUnit.SelectedIndex
                blockObject(block_count).cyl.yUnit = blockYCentUnit.SelectedIndex
                blockObject(block_count).cyl.zunit = blockZCentUnit.SelectedIndex
                blockObject(block_count).cyl.rUnit = blockRadUnit.SelectedIndex

                ' The bounding square is centred on the click. Example: Xcent 5 and radius 1.5
                ' give corner 3.5 and side 3.
                newx = blockObject(block_count).cyl.Xcent - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                newy = blockObject(block_count).cyl.zcent - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                newx1 = 2 * returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                newy1 = 2 * returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)

                blockObject(block_count).cyl.Xcent = returnUsingUnit(blockObject(block_count).cyl.Xcent, blockObject(block_count).cyl.xUnit)
                blockObject(block_count).cyl.zcent = returnUsingUnit(blockObject(block_count).cyl.zcent, blockObject(block_count).cyl.zunit)

            Else
                'if it is a horizontal cylinder
                'if plane = 1 then it is a cylinder in the yz plane:
                If cylBlock1.plane = 1 Then


                    ' For a yz-plane cylinder the click fixes the left edge in x and the centre in
                    ' z. The x extent is the cylinder's length (height) and the z extent is the
                    ' diameter.
                    blockObject(block_count).cyl.height = yzplanecyl.cylyzplanehinput
                    blockObject(block_count).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
                    blockObject(block_count).cyl.Ycent = yzplanecyl.cylyzplaneyinput
                    blockObject(block_count).cyl.zcent = (org_y - Origin_y) / convertGraphLength
                    blockObject(block_count).cyl.Rad = yzplanecyl.cylyzplanerinput
                    blockObject(block_count).cyl.hUnit = yzplanecyl.cylyzplanehunit
                    blockObject(block_count).cyl.xUnit = yzplanecyl.cylyzplanexunit
                    blockObject(block_count).cyl.yUnit = yzplanecyl.cylyzplaneyunit
                    blockObject(block_count).cyl.zunit = yzplanecyl.cylyzplanezunit
                    blockObject(block_count).cyl.rUnit = yzplanecyl.cylyzplanerunit
                    ' Rectangle values are taken before Xcent and zcent are converted into their
                    ' chosen units below.
                    newx = blockObject(block_count).cyl.Xcent
                    newy = blockObject(block_count).cyl.zcent - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)

                    newx1 = returntofeetindex(blockObject(block_count).cyl.height, blockObject(block_count).cyl.hUnit)
                    newy1 = 2 * returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                    blockObject(block_count).cyl.Xcent = returnUsingUnit(blockObject(block_count).cyl.Xcent, blockObject(block_count).cyl.xUnit)
                    blockObject(block_count).cyl.zcent = returnUsingUnit(blockObject(block_count).cyl.zcent, blockObject(block_count).cyl.zunit)


                End If
                'if plane =0 the cyl is aligned in the xy plane:
                If cylBlock1.plane = 0 Then


                    ' For an xy-plane cylinder the click is the centre in x and the near edge in
                    ' z. The x extent is the diameter and the z extent is the length (height).
                    blockObject(block_count).cyl.height = xyplanecyl.cylxyplanehinput
                    blockObject(block_count).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
                    blockObject(block_count).cyl.Ycent = xyplanecyl.cylxyplaneyinput
                    blockObject(block_count).cyl.zcent = (org_y - Origin_y) / convertGraphLength
                    blockObject(block_count).cyl.Rad = xyplanecyl.cylxyplanerinput
                    blockObject(block_count).cyl.hUnit = xyplanecyl.cylxyplanehunit
                    blockObject(block_count).cyl.xUnit = xyplanecyl.cylxyplanexunit
                    blockObject(block_count).cyl.yUnit = xyplanecyl.cylxyplaneyunit
                    blockObject(block_count).cyl.zunit = xyplanecyl.cylxyplanezunit
                    blockObject(block_count).cyl.rUnit = xyplanecyl.cylxyplanerunit

                    ' As in the other branches, the rectangle is computed in the common unit
                    ' before the centre is converted back.
                    newx = blockObject(block_count).cyl.Xcent - returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                    newy = blockObject(block_count).cyl.zcent
                    newx1 = 2 * returntofeetindex(blockObject(block_count).cyl.Rad, blockObject(block_count).cyl.rUnit)
                    newy1 = returntofeetindex(blockObject(block_count).cyl.height, blockObject(block_count).cyl.hUnit)
                    blockObject(block_count).cyl.Xcent = returnUsingUnit(blockObject(block_count).cyl.Xcent, blockObject(block_count).cyl.xUnit)
                    blockObject(block_count).cyl.zcent = returnUsingUnit(blockObject(block_count).cyl.zcent, blockObject(block_count).cyl.zunit)


                End If

            End If


        End If


        If blockObject(block_count).type = [CType].poly Then

            ' If neither option is checked, poly.type keeps the value already in the record.
            If createregularPoly.Checked = True Then
                blockObject(block_count).poly.type = 0
            End If

            If createirregularPoly.Checked = True Then
                blockObject(block_count).poly.type = 1
            End If
            '' Logic for Regular Polygon

            If blockObject(block_count).poly.type = 0 Then
                ' The regular polygon starts at the click and gets a square bounding box whose
                ' side equals the side length.
                blockObject(block_count).poly.reg.num = BlocknumSides.Text
                ' Height clipping uses the start Y as the base height.
                o = returntofeetindex(blockReghgh.Text, BlockHghregUnit.SelectedIndex) + returntofeetindex(BlockstartY.Text, BlockSYUnit.SelectedIndex) - RoomHeight
                If o > 0 Then
                    blockReghgh.Text = returnUsingUnit((returntofeetindex(blockReghgh.Text, BlockHghregUnit.SelectedIndex) - o), BlockHghregUnit.SelectedIndex)
                End If
                blockObject(block_count).poly.reg.height = blockReghgh.Text
                blockObject(block_count).poly.reg.length = blockreglen.Text

                blockObject(block_count).poly.reg.startX = (org_x - Origin_x) / convertGraphLength
                blockObject(block_count).poly.reg.StartY = BlockstartY.Text
                blockObject(block_count).poly.reg.startz = (org_y - Origin_y) / convertGraphLength
                blockObject(block_count).poly.reg.sXUnit = BlockSXUnit.SelectedIndex
                blockObject(block_count).poly.reg.sYUnit = BlockSYUnit.SelectedIndex
                blockObject(block_count).poly.reg.sZUnit = BlockSZUnit.SelectedIndex
                blockObject(block_count).poly.reg.hUnit = BlockHghregUnit.SelectedIndex
                blockObject(block_count).poly.reg.lUnit = blockreglenunit.SelectedIndex

                a = blockObject(block_count).poly.reg.num
                newx = blockObject(block_count).poly.reg.startX
                newy = blockObject(block_count).poly.reg.startz
                newx1 = (returntofeetindex(blockObject(block_count).poly.reg.length, blockObject(block_count).poly.reg.lUnit))
                newy1 = (returntofeetindex(blockObject(block_count).poly.reg.length, blockObject(block_count).poly.reg.lUnit))
                blockObject(block_count).poly.reg.startX = returnUsingUnit(blockObject(block_count).poly.reg.startX, blockObject(block_count).poly.reg.sXUnit)
                blockObject(block_count).poly.reg.startz = returnUsingUnit(blockObject(block_count).poly.reg.startz, blockObject(block_count).poly.reg.sZUnit)
            End If

            ''Logic for Irregular Polygon

            If blockObject(block_count).poly.type = 1 Then
                ' The vertex count comes from the number of entries in createirregList.
                blockObject(block_count).poly.irreg.num = createirregList.Items.Count
                a = blockObject(block_count).poly.irreg.num

                ' ReDim with upper bound a gives indices 0 to a; the loop below fills 0 to a-1.
                ReDim blockObject(block_count).poly.irreg.vert(a)
                ' The list is rebuilt with labels Vertex-1 to Vertex-n, so its count still equals
                ' a for the loops below.
                createirregList.Items.Clear()
                For b = 0 To a - 1
                    createirregList.Items.Add("Vertex-" & b + 1)
                Next

                For b = 0 To createirregList.Items.Count - 1
                    blockObject(block_count).poly.irreg.vert(b).x = irregx(b)
                    blockObject(block_count).poly.irreg.vert(b).y = irregy(b)
                    blockObject(block_count).poly.irreg.vert(b).z = irregz(b)
                    blockObject(block_count).poly.irreg.vert(b).xunit = irregxu(b)
                    blockObject(block_count).poly.irreg.vert(b).yunit = irregyu(b)
                    blockObject(block_count).poly.irreg.vert(b).zunit = irregzu(b)

                Next
                Dim difference_x As Double
                Dim difference_y As Double
                ' difference_x/y is the screen offset from vertex 0's drawn position to the click,
                ' and it moves the whole polygon so vertex 0 lands on the click. Example: vertex 0
                ' at x 2 with scale 20 and Origin_x 50 sits at 90, and a click at 150 gives 60.
                difference_x = org_x - ((returntofeetindex(blockObject(block_count).poly.irreg.vert(0).x, blockObject(block_count).poly.irreg.vert(0).xunit)) * convertGraphLength + Origin_x)
                difference_y = org_y - ((returntofeetindex(blockObject(block_count).poly.irreg.vert(0).z, blockObject(block_count).poly.irreg.vert(0).zunit)) * convertGraphLength + Origin_y)
                blockObject(block_count).poly.type = 1

                ' The height is clipped against the room using vertex 0's y as the base.
                o = returntofeetindex(BlockIrregHgh.Text, BlockIrregHghUnit.SelectedIndex) + returntofeetindex(irregy(0), irregyu(0)) - RoomHeight
                If o > 0 Then
                    BlockIrregHgh.Text = returnUsingUnit((returntofeetindex(BlockIrregHgh.Text, BlockIrregHghUnit.SelectedIndex) - o), BlockIrregHghUnit.SelectedIndex)
                End If
                blockObject(block_count).poly.irreg.height = BlockIrregHgh.Text
                blockObject(block_count).poly.irreg.hunit = BlockIrregHghUnit.SelectedIndex
                ' pts holds the screen-space outline passed to createBlockObject.
                ' newx/newy/newx1/newy1 stay 0 for this shape. Example: with the numbers above,
                ' vertex 0 maps to 90 + 60 = 150.
                ReDim blockObject(block_count).poly.pts(createirregList.Items.Count - 1)

                For b = 0 To createirregList.Items.Count - 1
                    blockObject(block_count).poly.pts(b).X = (returntofeetindex(blockObject(block_count).poly.irreg.vert(b).x, blockObject(block_count).poly.irreg.vert(b).xunit)) * convertGraphLength + Origin_x + difference_x
                    blockObject(block_count).poly.pts(b).Y = (returntofeetindex(blockObject(block_count).poly.irreg.vert(b).z, blockObject(block_count).poly.irreg.vert(b).zunit)) * convertGraphLength + Origin_y + difference_y
                Next
                Dim diffx As Double
                Dim diffy As Double
                For b = 0 To createirregList.Items.Count - 1

                    ' The screen shift is scaled by the factor for each vertex's unit index before
                    ' dividing by convertGraphLength. Example: shift 60 with factor 12 and scale
                    ' 20 adds 36 to that vertex. An index outside 0 to 4 keeps the previous
                    ' vertex's diffx.
                    Select Case irregxu(b)
                        Case 0
                            diffx = 1 * difference_x
                        Case 1
                            diffx = 12 * difference_x
                        Case 2
                            diffx = 0.3048 * difference_x
                        Case 3
                            diffx = 30.48 * difference_x
                        Case 4
                            diffx = 304.8 * difference_x
                        Case Else
                    End Select
                    Select Case irregzu(b)
                        Case 0
                            diffy = 1 * difference_y
                        Case 1
                            diffy = 12 * difference_y
                        Case 2
                            diffy = 0.3048 * difference_y
                        Case 3
                            diffy = 30.48 * difference_y
                        Case 4
                            diffy = 304.8 * difference_y
                        Case Else
                    End Select
                    ' The offset is added to the original irregx/irregz values, not to vert(b), so
                    ' the stored vertices are the input positions moved by the placement shift.
                    blockObject(block_count).poly.irreg.vert(b).x = irregx(b) + (diffx / convertGraphLength)
                    blockObject(block_count).poly.irreg.vert(b).z = irregz(b) + (diffy / convertGraphLength)
                Next
            End If
        End If


        ' Heat, flow and display settings are shared by every shape and read regardless of type.
        blockObject(block_count).heat = blockheatgenInput.Text
        blockObject(block_count).heatUnit = blockheatgenUnit.SelectedIndex
        blockObject(block_count).flow = createblockflowRate.Text
        blockObject(block_count).flowUnit = createblockflowRateUnit.SelectedIndex
        blockObject(block_count).color = createBlockColor.BackColor
        blockObject(block_count).fill = createBlockFill.CheckState
        blockObject(block_count).visible = createBlockVisible.CheckState

        ' The rectangle moves from the common unit to screen units; the irregular polygon's zeros
        ' stay zero.
        newx *= convertGraphLength
        newy *= convertGraphLength
        newx1 *= convertGraphLength
        newy1 *= convertGraphLength


        Dim iszoom As Boolean
        ' Location index 1 makes createBlockObject draw the block in zoom mode.
        If blockObject(block_count).loc = 1 Then
            iszoom = True
        Else : iszoom = False
        End If

        ' Any older label reference is dropped; a new one is made only when new_loc is 3.
        blockObject(block_count).textobject = Nothing

        ' gObject is read right after this call and kept as this block's graphic, so the call
        ' order matters.
        Me.createBlockObject(newx, newy, newx1, newy1, blockObject(block_count).color, blockObject(block_count).type, blockObject(block_count).name, blockObject(block_count).poly.reg.num, blockObject(block_count).poly.type, blockObject(block_count).poly.pts, blockObject(block_count).cyl.vert, blockObject(block_count).cyl.plane, iszoom)
        ' Count links the graphic back to its slot in blockObject.
        gObject.Count = block_count
        blockObject(block_count).blockgraphicobject = gObject
        blockObject(block_count).flag = True

        ' A block placed with create location 3 gets a text label at its graphic's position. The
        ' label carries the same block index and is added to the design surface's drawing list,
        ' and Invalidate makes the surface repaint.
        If blockObject(block_count).new_loc = 3 Then
            blockObject(block_count).textobject = Me.addText(blockObject(block_count).blockgraphicobject.X, blockObject(block_count).blockgraphicobject.Y)
            blockObject(block_count).textobject.Count = block_count
            blockObject(block_count).textobject.Type = "GRID"
            blockObject(block_count).textobject.Name = "PDUB"
            DesignSurface1.drawingObjects.Add(blockObject(block_count).textobject)
            DesignSurface1.Invalidate()
        End If

        ' The new block becomes the selected object on the design surface.
        DesignSurface1.SelectedObject = blockObject(block_count).blockgraphicobject

    End Sub

End Class
