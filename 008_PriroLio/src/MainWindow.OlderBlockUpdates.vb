' Copies the block editor's shared fields onto the selected block, recalculates its footprint
' rectangle and replaces its shape on DesignSurface1. It also does the reverse, loading a selected
' block's stored values back into those editor fields. A third routine takes plenum blocks off the
' surface. The usual order is editblockupdate1 to fill the editor fields from the selected object,
' then recentblockupdate1 to write them back at a canvas point. All three share blockObject,
' block_count, Block_id and the EditBlockModule fields. Sizes and units are stored exactly as
' entered. The scaling to a common unit is applied only to build the rectangle, and then the
' stored values are put back.
Option Strict Off
Option Explicit On
Imports Welvoro.RSFLib
Imports PriroLio.EditBlockModule
Partial Public Class MainWindow
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' org_x and org_y are canvas coordinates; (org - Origin) / convertGraphLength turns them into
  ''' model positions for X and Z. Block_id must already point at the edited block. The routine
  ''' fills cubx, cuby, cublen and cubwid as a rectangle (left, top, length, width) in the common
  ''' unit, then scales it to canvas size for createBlockObject. For example, with Origin_x 100,
  ''' org_x 340 and convertGraphLength 20, the X position becomes 12 before any unit scaling.
  ''' </summary>
  Public Sub recentblockupdate1(ByVal org_x As Double, ByVal org_y As Double)
    Dim i As Integer
    Dim cubx As Double
    Dim cuby As Double
    Dim cublen As Double
    Dim cubwid As Double
    Dim cubx1 As Double
    Dim cuby1 As Double
    Dim cublen1 As Double
    Dim cubwid1 As Double
    Dim iUnit As Integer
    Dim cylx As Double
    Dim cylz As Double
    Dim cylrad As Double

    Dim regx As Double
    Dim regy As Double
    Dim regz As Double
    ' Name, location and type are copied for every shape. The type set here is also the one passed
    ' to createBlockObject at the end.
    blockObject(Block_id).name = editBlockName
    blockObject(Block_id).loc = EditBlockModule.editblocklocation
    blockObject(Block_id).type = EditBlockModule.editblocktype

    ' Each branch stores the entered values and unit indexes. It then scales a working copy by the
    ' unit index: 0 keeps the value, 1 to 4 multiply by a fixed factor, and any other index leaves
    ' it unchanged. After reading off the rectangle, it restores the entered values.
    Select Case editblocktype
      Case BlockType.CUBE
        blockObject(Block_id).cub.lUnit = editblockLenUnit
        blockObject(Block_id).cub.wUnit = editblockWidUnit
        blockObject(Block_id).cub.hUnit = editblockHghUnit
        blockObject(Block_id).cub.xUnit = EditBlockModule.editblockXDistUnit
        blockObject(Block_id).cub.yunit = EditBlockModule.editBlockYDistUnit
        blockObject(Block_id).cub.zUnit = EditBlockModule.editblockZDistUnit
        blockObject(Block_id).cub.length = editblockLenInput
        blockObject(Block_id).cub.width = editblockWidInput
        blockObject(Block_id).cub.height = editblockHghInput
        ' Y comes from the editor input, while X and Z come from the clicked canvas point. The
        ' block is therefore placed where the user clicked, not at any typed X or Z distance.
        blockObject(Block_id).cub.Xdist = (org_x - Origin_x) / convertGraphLength
        blockObject(Block_id).cub.Ydist = EditBlockModule.editBlockYDistInput
        blockObject(Block_id).cub.Zdist = (org_y - Origin_y) / convertGraphLength

        ' These four are overwritten at 111 after scaling, so only the later values reach the
        ' rectangle.
        cubx = blockObject(Block_id).cub.Xdist
        cuby = blockObject(Block_id).cub.Zdist
        cublen = blockObject(Block_id).cub.length
        cubwid = blockObject(Block_id).cub.width
        ' Unscaled copies are kept so that the stored cube can be restored at 116 once the
        ' rectangle has been read off.
        cubx1 = blockObject(Block_id).cub.Xdist
        cuby1 = blockObject(Block_id).cub.Zdist
        cublen1 = blockObject(Block_id).cub.length
        cubwid1 = blockObject(Block_id).cub.width


        ' Worked example: X distance 12 with unit 1 gives 12 * 0.0833… = 1. With unit 2 it gives
        ' about 39.37.
        iUnit = editblockXDistUnit
        Select Case iUnit
          Case 0
            blockObject(Block_id).cub.Xdist = 1.0# * blockObject(Block_id).cub.Xdist
          Case 1
            blockObject(Block_id).cub.Xdist = 0.08333333333333333 * blockObject(Block_id).cub.Xdist
          Case 2
            blockObject(Block_id).cub.Xdist = 3.280839895013123 * blockObject(Block_id).cub.Xdist
          Case 3
            blockObject(Block_id).cub.Xdist = 0.03280839895013123 * blockObject(Block_id).cub.Xdist
          Case 4
            blockObject(Block_id).cub.Xdist = 0.0032808398950131233 * blockObject(Block_id).cub.Xdist
        End Select

        ' Z uses its own unit index, independent of X. The two axes can therefore be scaled by
        ' different factors.
        iUnit = editblockZDistUnit
        Select Case iUnit
          Case 0
            blockObject(Block_id).cub.Zdist = 1.0# * blockObject(Block_id).cub.Zdist
          Case 1
            blockObject(Block_id).cub.Zdist = 0.08333333333333333 * blockObject(Block_id).cub.Zdist
          Case 2
            blockObject(Block_id).cub.Zdist = 3.280839895013123 * blockObject(Block_id).cub.Zdist
          Case 3
            blockObject(Block_id).cub.Zdist = 0.03280839895013123 * blockObject(Block_id).cub.Zdist
          Case 4
            blockObject(Block_id).cub.Zdist = 0.0032808398950131233 * blockObject(Block_id).cub.Zdist
        End Select

        ' Length and width are scaled the same way and become the rectangle's size. Height and Y
        ' are not scaled, because the plan view does not use them.
        iUnit = EditBlockModule.editblockLenUnit
        Select Case iUnit
          Case 0
            blockObject(Block_id).cub.length = 1.0# * blockObject(Block_id).cub.length
          Case 1
            blockObject(Block_id).cub.length = 0.08333333333333333 * blockObject(Block_id).cub.length
          Case 2
            blockObject(Block_id).cub.length = 3.280839895013123 * blockObject(Block_id).cub.length
          Case 3
            blockObject(Block_id).cub.length = 0.03280839895013123 * blockObject(Block_id).cub.length
          Case 4
            blockObject(Block_id).cub.length = 0.0032808398950131233 * blockObject(Block_id).cub.length
        End Select

        ' Width is scaled by its own unit index, separate from length, in the same way as the
        ' distances above.
        iUnit = editblockWidUnit
        Select Case iUnit
          Case 0
            blockObject(Block_id).cub.width = 1.0# * blockObject(Block_id).cub.width
          Case 1
            blockObject(Block_id).cub.width = 0.08333333333333333 * blockObject(Block_id).cub.width
          Case 2
            blockObject(Block_id).cub.width = 3.280839895013123 * blockObject(Block_id).cub.width
          Case 3
            blockObject(Block_id).cub.width = 0.03280839895013123 * blockObject(Block_id).cub.width
          Case 4
            blockObject(Block_id).cub.width = 0.0032808398950131233 * blockObject(Block_id).cub.width
        End Select

        ' The rectangle corner is (X, Z) and its size is (length, width), all in the common unit.
        cubx = blockObject(Block_id).cub.Xdist
        cuby = blockObject(Block_id).cub.Zdist
        cublen = blockObject(Block_id).cub.length
        cubwid = blockObject(Block_id).cub.width

        ' The cube keeps its values in the units the user chose, so later reads at 449 round and
        ' show them as entered.
        blockObject(Block_id).cub.Xdist = cubx1
        blockObject(Block_id).cub.Zdist = cuby1
        blockObject(Block_id).cub.length = cublen1
        blockObject(Block_id).cub.width = cubwid1
      Case BlockType.CYLINDER
        ' The vertical flag is copied from the editor first, because the branches below test the
        ' stored flag, not editVertCyl.
        If editVertCyl = True Then
          blockObject(Block_id).cyl.vert = True
        Else
          blockObject(Block_id).cyl.vert = False
        End If
        ' A vertical cylinder appears in plan as a circle inside a square of side 2 × radius.
        If blockObject(Block_id).cyl.vert = True Then
          blockObject(Block_id).cyl.hUnit = editBlockHghCylUnit
          blockObject(Block_id).cyl.xUnit = editBlockXcentUnit
          blockObject(Block_id).cyl.yUnit = editBlockYcentUnit
          blockObject(Block_id).cyl.zunit = editBlockZcentUnit
          blockObject(Block_id).cyl.rUnit = editBlockRadUnit
          blockObject(Block_id).cyl.height = editBlockHgh
          ' The centre is taken from the click point in the same way as the cube corner.
          blockObject(Block_id).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
          blockObject(Block_id).cyl.Ycent = editBlockYcent
          blockObject(Block_id).cyl.zcent = (org_y - Origin_y) / convertGraphLength
          blockObject(Block_id).cyl.Rad = editBlockRad
          ' The centre and radius are saved before scaling, so the stored cylinder can be restored
          ' at 184.
          iUnit = editBlockXcentUnit
          cylx = blockObject(Block_id).cyl.Xcent
          cylz = blockObject(Block_id).cyl.zcent
          cylrad = blockObject(Block_id).cyl.Rad
          Select Case iUnit
            Case 0
              blockObject(Block_id).cyl.Xcent = 1.0# * blockObject(Block_id).cyl.Xcent
            Case 1
              blockObject(Block_id).cyl.Xcent = 0.08333333333333333 * blockObject(Block_id).cyl.Xcent
            Case 2
              blockObject(Block_id).cyl.Xcent = 3.280839895013123 * blockObject(Block_id).cyl.Xcent
            Case 3
              blockObject(Block_id).cyl.Xcent = 0.03280839895013123 * blockObject(Block_id).cyl.Xcent
            Case 4
              blockObject(Block_id).cyl.Xcent = 0.0032808398950131233 * blockObject(Block_id).cyl.Xcent
          End Select

          iUnit = editBlockZcentUnit
          Select Case iUnit
            Case 0
              blockObject(Block_id).cyl.zcent = 1.0# * blockObject(Block_id).cyl.zcent
            Case 1
              blockObject(Block_id).cyl.zcent = 0.08333333333333333 * blockObject(Block_id).cyl.zcent
            Case 2
              blockObject(Block_id).cyl.zcent = 3.280839895013123 * blockObject(Block_id).cyl.zcent
            Case 3
              blockObject(Block_id).cyl.zcent = 0.03280839895013123 * blockObject(Block_id).cyl.zcent
            Case 4
              blockObject(Block_id).cyl.zcent = 0.0032808398950131233 * blockObject(Block_id).cyl.zcent
          End Select
          iUnit = editBlockRadUnit
          Select Case iUnit
            Case 0
              blockObject(Block_id).cyl.Rad = 1.0# * blockObject(Block_id).cyl.Rad
            Case 1
              blockObject(Block_id).cyl.Rad = 0.08333333333333333 * blockObject(Block_id).cyl.Rad
            Case 2
              blockObject(Block_id).cyl.Rad = 3.280839895013123 * blockObject(Block_id).cyl.Rad
            Case 3
              blockObject(Block_id).cyl.Rad = 0.03280839895013123 * blockObject(Block_id).cyl.Rad
            Case 4
              blockObject(Block_id).cyl.Rad = 0.0032808398950131233 * blockObject(Block_id).cyl.Rad
          End Select
          ' Worked example: centre X 5, centre Z 8 and radius 2 in the common unit give a square
          ' with corner (3, 6) and sides of 4.
          cubx = blockObject(Block_id).cyl.Xcent - blockObject(Block_id).cyl.Rad
          cuby = blockObject(Block_id).cyl.zcent - blockObject(Block_id).cyl.Rad
          cublen = 2.0# * blockObject(Block_id).cyl.Rad
          cubwid = 2.0# * blockObject(Block_id).cyl.Rad
          ' Only centre and radius were scaled, so only those three are put back.
          blockObject(Block_id).cyl.Xcent = cylx
          blockObject(Block_id).cyl.zcent = cylz
          blockObject(Block_id).cyl.Rad = cylrad
          ' ******  this section is when a horizantal cylinder is selected  ***********

        Else
          ' A horizontal cylinder takes its plane from editblockplane. Only the XY and YZ planes
          ' produce a rectangle. Any other plane leaves cubx to cubwid at their defaults of 0.
          blockObject(Block_id).cyl.plane = editblockplane
          If blockObject(Block_id).cyl.plane = CylinderPlaneType.XY_AXIS_PLANE Then
            blockObject(Block_id).cyl.hUnit = editcylxyplanehunit
            blockObject(Block_id).cyl.xUnit = editcylxyplanexunit
            blockObject(Block_id).cyl.yUnit = editcylxyplaneyunit
            blockObject(Block_id).cyl.zunit = editcylxyplanezunit
            blockObject(Block_id).cyl.rUnit = editcylxyplanerunit
            blockObject(Block_id).cyl.height = editcylxyplanehinput
            ' The clicked point sets the centre for horizontal cylinders as well.
            blockObject(Block_id).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
            blockObject(Block_id).cyl.Ycent = editcylxyplaneyinput
            blockObject(Block_id).cyl.zcent = (org_y - Origin_y) / convertGraphLength
            blockObject(Block_id).cyl.Rad = editcylxyplanerinput
            iUnit = editcylxyplanexunit
            cylx = blockObject(Block_id).cyl.Xcent
            cylz = blockObject(Block_id).cyl.zcent
            cylrad = blockObject(Block_id).cyl.Rad
            ' cubwid1 is reused here to hold the unscaled height, since height is scaled in this
            ' branch and must be restored.
            cubwid1 = blockObject(Block_id).cyl.height
            Select Case iUnit
              Case 0
                blockObject(Block_id).cyl.Xcent = 1.0# * blockObject(Block_id).cyl.Xcent
              Case 1
                blockObject(Block_id).cyl.Xcent = 0.08333333333333333 * blockObject(Block_id).cyl.Xcent
              Case 2
                blockObject(Block_id).cyl.Xcent = 3.280839895013123 * blockObject(Block_id).cyl.Xcent
              Case 3
                blockObject(Block_id).cyl.Xcent = 0.03280839895013123 * blockObject(Block_id).cyl.Xcent
              Case 4
                blockObject(Block_id).cyl.Xcent = 0.0032808398950131233 * blockObject(Block_id).cyl.Xcent
            End Select
            iUnit = editcylxyplanezunit
            Select Case iUnit
              Case 0
                blockObject(Block_id).cyl.zcent = 1.0# * blockObject(Block_id).cyl.zcent
              Case 1
                blockObject(Block_id).cyl.zcent = 0.08333333333333333 * blockObject(Block_id).cyl.zcent
              Case 2
                blockObject(Block_id).cyl.zcent = 3.280839895013123 * blockObject(Block_id).cyl.zcent
              Case 3
                blockObject(Block_id).cyl.zcent = 0.03280839895013123 * blockObject(Block_id).cyl.zcent
              Case 4
                blockObject(Block_id).cyl.zcent = 0.0032808398950131233 * blockObject(Block_id).cyl.zcent
            End Select
            iUnit = editcylxyplanerunit
            Select Case iUnit
              Case 0
                blockObject(Block_id).cyl.Rad = 1.0# * blockObject(Block_id).cyl.Rad
              Case 1
                blockObject(Block_id).cyl.Rad = 0.08333333333333333 * blockObject(Block_id).cyl.Rad
              Case 2
                blockObject(Block_id).cyl.Rad = 3.280839895013123 * blockObject(Block_id).cyl.Rad
              Case 3
                blockObject(Block_id).cyl.Rad = 0.03280839895013123 * blockObject(Block_id).cyl.Rad
              Case 4
                blockObject(Block_id).cyl.Rad = 0.0032808398950131233 * blockObject(Block_id).cyl.Rad
            End Select
            iUnit = editcylxyplanehunit
            Select Case iUnit
              Case 0
                blockObject(Block_id).cyl.height = 1.0# * blockObject(Block_id).cyl.height
              Case 1
                blockObject(Block_id).cyl.height = 0.08333333333333333 * blockObject(Block_id).cyl.height
              Case 2
                blockObject(Block_id).cyl.height = 3.280839895013123 * blockObject(Block_id).cyl.height
              Case 3
                blockObject(Block_id).cyl.height = 0.03280839895013123 * blockObject(Block_id).cyl.height
              Case 4
                blockObject(Block_id).cyl.height = 0.0032808398950131233 * blockObject(Block_id).cyl.height
            End Select
            ' In the XY plane the X extent is centred (centre - radius, width 2 × radius). The Z
            ' extent starts at the centre and runs for the height. For example, centre (5, 8),
            ' radius 2 and height 6 give corner (3, 8) and size 4 × 6.
            cubx = blockObject(Block_id).cyl.Xcent - blockObject(Block_id).cyl.Rad
            cuby = blockObject(Block_id).cyl.zcent
            cublen = 2.0# * blockObject(Block_id).cyl.Rad
            cubwid = blockObject(Block_id).cyl.height
            ' All four scaled fields, including height, are restored to their entered values.
            blockObject(Block_id).cyl.Xcent = cylx
            blockObject(Block_id).cyl.zcent = cylz
            blockObject(Block_id).cyl.Rad = cylrad
            blockObject(Block_id).cyl.height = cubwid1
          End If
          ' This is tested separately, not with ElseIf, but only one plane value can match, so at
          ' most one of the two blocks runs.
          If blockObject(Block_id).cyl.plane = CylinderPlaneType.YZ_AXIS_PLANE Then
            blockObject(Block_id).cyl.hUnit = editcylyzplanehunit
            blockObject(Block_id).cyl.xUnit = editcylyzplanexunit
            blockObject(Block_id).cyl.yUnit = editcylyzplaneyunit
            blockObject(Block_id).cyl.zunit = editcylyzplanezunit
            blockObject(Block_id).cyl.rUnit = editcylyzplanerunit
            blockObject(Block_id).cyl.height = editcylyzplanehinput
            blockObject(Block_id).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
            blockObject(Block_id).cyl.Ycent = editcylyzplaneyinput
            blockObject(Block_id).cyl.zcent = (org_y - Origin_y) / convertGraphLength
            blockObject(Block_id).cyl.Rad = editcylyzplanerinput
            iUnit = editcylyzplanexunit
            cylx = blockObject(Block_id).cyl.Xcent
            cylz = blockObject(Block_id).cyl.zcent
            cylrad = blockObject(Block_id).cyl.Rad
            cubwid1 = blockObject(Block_id).cyl.height
            Select Case iUnit
              Case 0
                blockObject(Block_id).cyl.Xcent = 1.0# * blockObject(Block_id).cyl.Xcent
              Case 1
                blockObject(Block_id).cyl.Xcent = 0.08333333333333333 * blockObject(Block_id).cyl.Xcent
              Case 2
                blockObject(Block_id).cyl.Xcent = 3.280839895013123 * blockObject(Block_id).cyl.Xcent
              Case 3
                blockObject(Block_id).cyl.Xcent = 0.03280839895013123 * blockObject(Block_id).cyl.Xcent
              Case 4
                blockObject(Block_id).cyl.Xcent = 0.0032808398950131233 * blockObject(Block_id).cyl.Xcent
            End Select

            iUnit = editcylyzplanezunit
            Select Case iUnit
              Case 0
                blockObject(Block_id).cyl.zcent = 1.0# * blockObject(Block_id).cyl.zcent
              Case 1
                blockObject(Block_id).cyl.zcent = 0.08333333333333333 * blockObject(Block_id).cyl.zcent
              Case 2
                blockObject(Block_id).cyl.zcent = 3.280839895013123 * blockObject(Block_id).cyl.zcent
              Case 3
                blockObject(Block_id).cyl.zcent = 0.03280839895013123 * blockObject(Block_id).cyl.zcent
              Case 4
                blockObject(Block_id).cyl.zcent = 0.0032808398950131233 * blockObject(Block_id).cyl.zcent
            End Select
            iUnit = editcylyzplanerunit
            Select Case iUnit
              Case 0
                blockObject(Block_id).cyl.Rad = 1.0# * blockObject(Block_id).cyl.Rad
              Case 1
                blockObject(Block_id).cyl.Rad = 0.08333333333333333 * blockObject(Block_id).cyl.Rad
              Case 2
                blockObject(Block_id).cyl.Rad = 3.280839895013123 * blockObject(Block_id).cyl.Rad
              Case 3
                blockObject(Block_id).cyl.Rad = 0.03280839895013123 * blockObject(Block_id).cyl.Rad
              Case 4
                blockObject(Block_id).cyl.Rad = 0.0032808398950131233 * blockObject(Block_id).cyl.Rad
            End Select
            iUnit = editcylyzplanehunit

            Select Case iUnit
              Case 0
                blockObject(Block_id).cyl.height = 1.0# * blockObject(Block_id).cyl.height
              Case 1
                blockObject(Block_id).cyl.height = 0.08333333333333333 * blockObject(Block_id).cyl.height
              Case 2
                blockObject(Block_id).cyl.height = 3.280839895013123 * blockObject(Block_id).cyl.height
              Case 3
                blockObject(Block_id).cyl.height = 0.03280839895013123 * blockObject(Block_id).cyl.height
              Case 4
                blockObject(Block_id).cyl.height = 0.0032808398950131233 * blockObject(Block_id).cyl.height
            End Select
            ' In the YZ plane the axes swap roles. X starts at the centre and runs for the height,
            ' while Z is centred with extent 2 × radius. For example, centre (5, 8), radius 2 and
            ' height 6 give corner (5, 6) and size 6 × 4.
            cubx = blockObject(Block_id).cyl.Xcent
            cuby = blockObject(Block_id).cyl.zcent - blockObject(Block_id).cyl.Rad
            cublen = blockObject(Block_id).cyl.height
            cubwid = 2.0# * blockObject(Block_id).cyl.Rad
            ' The entered centre, radius and height are put back so the stored cylinder keeps its
            ' own units.
            blockObject(Block_id).cyl.Xcent = cylx
            blockObject(Block_id).cyl.zcent = cylz
            blockObject(Block_id).cyl.Rad = cylrad
            blockObject(Block_id).cyl.height = cubwid1
          End If
        End If

      Case BlockType.POLY
        ' regularPoly and irregularPoly are checked independently. If both were set, the irregular
        ' branch would run second and set poly.type last.
        If EditBlockModule.regularPoly = True Then
          blockObject(Block_id).poly.type = PolygonType.REGULAR
          blockObject(Block_id).poly.reg.sXUnit = EditBlockModule.editBlockSXUnit
          blockObject(Block_id).poly.reg.sYUnit = EditBlockModule.editBlockSYUnit
          blockObject(Block_id).poly.reg.sZUnit = EditBlockModule.editBlockSZUnit
          blockObject(Block_id).poly.reg.hUnit = EditBlockModule.editBlockHghregUnit
          blockObject(Block_id).poly.reg.lUnit = EditBlockModule.editblockreglenunit
          blockObject(Block_id).poly.reg.num = EditBlockModule.editBlocknumSides
          blockObject(Block_id).poly.reg.height = EditBlockModule.editblockReghgh
          blockObject(Block_id).poly.reg.length = EditBlockModule.editblockreglen
          ' The start point comes from the click. Y and the side length come from the editor.
          blockObject(Block_id).poly.reg.startX = (org_x - Origin_x) / convertGraphLength
          blockObject(Block_id).poly.reg.StartY = EditBlockModule.editBlockstartY
          blockObject(Block_id).poly.reg.startz = (org_y - Origin_y) / convertGraphLength

          ' regy holds the side length, not a Y value; it is the one that gets restored to
          ' poly.reg.length at 379.
          regx = blockObject(Block_id).poly.reg.startX
          regz = blockObject(Block_id).poly.reg.startz

          regy = blockObject(Block_id).poly.reg.length


          ' Regular polygons use returntofeetindex with each value's unit index, instead of the
          ' inline factor tables used for cubes and cylinders.
          blockObject(Block_id).poly.reg.startX = returntofeetindex(regx, EditBlockModule.editBlockSXUnit)
          blockObject(Block_id).poly.reg.startz = returntofeetindex(regz, EditBlockModule.editBlockSZUnit)
          blockObject(Block_id).poly.reg.length = returntofeetindex(regy, EditBlockModule.editblockreglenunit)

          ' The rectangle is a square placed at the start point with both sides equal to the
          ' converted side length. For example, a start of (2, 3) and a length of 4 give corner
          ' (2, 3) and a 4 × 4 square.
          cubx = blockObject(Block_id).poly.reg.startX
          cuby = blockObject(Block_id).poly.reg.startz
          cublen = blockObject(Block_id).poly.reg.length
          cubwid = blockObject(Block_id).poly.reg.length

          ' The start point and length go back to their entered values after the square is read
          ' off.
          blockObject(Block_id).poly.reg.startX = regx
          blockObject(Block_id).poly.reg.startz = regz
          blockObject(Block_id).poly.reg.length = regy

        End If

        ' For irregular polygons cubx to cubwid are not set, so the rectangle stays at 0 and the
        ' shape is defined by poly.pts instead.
        If EditBlockModule.irregularPoly = True Then
          blockObject(Block_id).poly.type = PolygonType.IRREG
          blockObject(Block_id).poly.irreg.num = EditBlockModule.Count
          blockObject(Block_id).poly.irreg.height = EditBlockModule.editBlockIrregHgh
          blockObject(Block_id).poly.irreg.hunit = EditBlockModule.editBlockIrregHghUnit
          ' The vertex array is sized to the number of list entries. poly.irreg.vert must
          ' therefore hold at least that many entries for the loop below.
          ReDim blockObject(Block_id).poly.pts(irregList.Items.Count - 1)

          ' Each vertex goes from model units to canvas position by scaling with
          ' convertGraphLength and adding Origin, the inverse of the click mapping at 41. For
          ' example, x 12 with convertGraphLength 20 and Origin_x 100 gives 340.
          For i = 0 To irregList.Items.Count - 1
            blockObject(Block_id).poly.pts(i).X = returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).x, blockObject(Block_id).poly.irreg.vert(i).xunit) * convertGraphLength + Origin_x
            blockObject(Block_id).poly.pts(i).Y = returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).z, blockObject(Block_id).poly.irreg.vert(i).zunit) * convertGraphLength + Origin_y
          Next

          ' Any earlier marker is removed before a new one is drawn, so that only one marker stays
          ' on the surface.
          If (Not dummyblock Is Nothing) Then
            DesignSurface1.DeleteObject(dummyblock)
            dummyblock = Nothing
          End If
          ' A circle marker is drawn at the vertex currently selected in irregList. This needs a
          ' selected item, because SelectedIndex indexes poly.pts directly.
          dummyblock = drawCircle(blockObject(Block_id).poly.pts(irregList.SelectedIndex).X, blockObject(Block_id).poly.pts(irregList.SelectedIndex).Y)

        End If

    End Select

    ' Heat, heat unit and colour are copied for every shape type, after the shape-specific fields.
    blockObject(Block_id).heat = EditBlockModule.editblockheatgenInput
    blockObject(Block_id).heatUnit = EditBlockModule.editBlockHeatGenUnit
    blockObject(Block_id).color = EditBlockModule.editBlockColor

    ' The rectangle is converted from the common unit to canvas size with the same
    ' convertGraphLength used for the click mapping.
    cubx = cubx * convertGraphLength
    cuby = cuby * convertGraphLength
    cublen = cublen * convertGraphLength
    cubwid = cubwid * convertGraphLength

    ' The old drawing is removed by deleting the surface's selected object. The edited block must
    ' therefore still be the selected object at this point.
    DesignSurface1.DeleteSelectedObject()
    Dim _Block_loc As Boolean


    ' The location is reduced to a plenum flag, which is the only location detail
    ' createBlockObject receives.
    If blockObject(Block_id).loc = BLOCKLOC.PLENUM Then
      _Block_loc = True
    Else
      _Block_loc = False
    End If
    ' Cylinder and polygon fields are passed for every type; createBlockObject receives the block
    ' type and can choose among them.
    createBlockObject(cubx, cuby, cublen, cubwid, blockObject(Block_id).color, blockObject(Block_id).type, blockObject(Block_id).name, CInt(blockObject(Block_id).poly.reg.num), blockObject(Block_id).poly.type, blockObject(Block_id).poly.pts, blockObject(Block_id).cyl.vert, blockObject(Block_id).cyl.plane, _Block_loc)

    ' The vertex marker is added back to the drawing list after the new shape is created, and the
    ' surface is redrawn so that both appear.
    If (Not dummyblock Is Nothing) Then
      DesignSurface1.drawingObjects.Add(dummyblock)
      Me.DesignSurface1.Invalidate()
    End If
    ' gObject is stamped with the block's index in Count and stored on the block. This links the
    ' drawing back to its entry in blockObject.
    gObject.Count = Block_id
    blockObject(Block_id).blockgraphicobject = gObject
    ' flag marks that the block has a graphic; hideplenumBlock1 only acts on blocks with this set.
    blockObject(Block_id).flag = True
  End Sub
  ''' <summary>
  ''' Loads the selected block's stored values into the EditBlockModule fields so the editor shows
  ''' them. It is the reverse of recentblockupdate1. DesignSurface1.SelectedObject must be set
  ''' before the call.
  ''' </summary>
  Public Sub editblockupdate1()
    Dim i As Integer
    Dim item As Integer
    ' Blocks are matched by name against the selected object. The first match wins because of Exit
    ' For, so among duplicate names the lowest index is used.
    For i = 0 To block_count - 1
      ' If no name matches, no editor field changes and Block_id keeps its previous value.
      If blockObject(i).name = DesignSurface1.SelectedObject.Name Then
        ' Setting Block_id here also makes the polygon tests below, which index by Block_id, read
        ' the same block as i.
        Block_id = i ' added to set Block_id in case of editblock
        editblocktype = blockObject(i).type
        editBlockName = blockObject(i).name
        ' X and Z positions are not loaded for cubes or cylinders; recentblockupdate1 recomputes
        ' them from the click point.
        Select Case blockObject(i).type
          Case BlockType.CUBE
            editblockLenUnit = blockObject(i).cub.lUnit
            editblockWidUnit = blockObject(i).cub.wUnit
            editblockHghUnit = blockObject(i).cub.hUnit
            editblockXDistUnit = blockObject(i).cub.xUnit
            editBlockYDistUnit = blockObject(i).cub.yunit
            editblockZDistUnit = blockObject(i).cub.zUnit
            ' Values are shown rounded to two decimals, e.g. 3.14159 becomes 3.14. Writing them
            ' back stores the rounded figure.
            editblockLenInput = Math.Round(blockObject(i).cub.length, 2)
            editblockWidInput = Math.Round(blockObject(i).cub.width, 2)
            editblockHghInput = Math.Round(blockObject(i).cub.height, 2)
            editBlockYDistInput = Math.Round(blockObject(i).cub.Ydist, 2)
          Case BlockType.CYLINDER
            ' The vertical branch loads the vertical-cylinder fields. Horizontal cylinders load
            ' only the field set for their plane.
            If blockObject(i).cyl.vert = True Then
              editBlockRadUnit = blockObject(i).cyl.rUnit
              editBlockHghCylUnit = blockObject(i).cyl.hUnit
              editBlockXcentUnit = blockObject(i).cyl.xUnit
              editBlockYcentUnit = blockObject(i).cyl.yUnit
              editBlockZcentUnit = blockObject(i).cyl.zunit
              editBlockRad = Math.Round(blockObject(i).cyl.Rad, 2)
              editBlockHgh = Math.Round(blockObject(i).cyl.height, 2)
              editBlockYcent = Math.Round(blockObject(i).cyl.Ycent, 2)
            Else


              ' A horizontal cylinder with a plane other than XY or YZ leaves every plane field
              ' unchanged.
              If blockObject(i).cyl.plane = CylinderPlaneType.XY_AXIS_PLANE Then
                editblockplane = CylinderPlaneType.XY_AXIS_PLANE
                editcylxyplanerunit = blockObject(i).cyl.rUnit
                editcylxyplanehunit = blockObject(i).cyl.hUnit
                editcylxyplanexunit = blockObject(i).cyl.xUnit
                editcylxyplaneyunit = blockObject(i).cyl.yUnit
                editcylxyplanezunit = blockObject(i).cyl.zunit
                editcylxyplanerinput = Math.Round(blockObject(i).cyl.Rad, 2)
                editcylxyplanehinput = Math.Round(blockObject(i).cyl.height, 2)
                editcylxyplaneyinput = Math.Round(blockObject(i).cyl.Ycent, 2)
              End If

              If blockObject(i).cyl.plane = CylinderPlaneType.YZ_AXIS_PLANE Then
                editblockplane = CylinderPlaneType.YZ_AXIS_PLANE
                editcylyzplanerunit = blockObject(i).cyl.rUnit
                editcylyzplanehunit = blockObject(i).cyl.hUnit
                editcylyzplanexunit = blockObject(i).cyl.xUnit
                editcylyzplaneyunit = blockObject(i).cyl.yUnit
                editcylyzplanezunit = blockObject(i).cyl.zunit
                editcylyzplanerinput = Math.Round(blockObject(i).cyl.Rad, 2)
                editcylyzplanehinput = Math.Round(blockObject(i).cyl.height, 2)
                editcylyzplaneyinput = Math.Round(blockObject(i).cyl.Ycent, 2)
              End If
            End If
          Case BlockType.POLY

            ' Regular polygons load the start Y, height, side length and side count, but not start
            ' X and Z, which come from the click.
            If blockObject(Block_id).poly.type = PolygonType.REGULAR Then
              editBlockHghregUnit = blockObject(i).poly.reg.hUnit
              editblockreglenunit = blockObject(i).poly.reg.lUnit
              editBlockSXUnit = blockObject(i).poly.reg.sXUnit
              editBlockSYUnit = blockObject(i).poly.reg.sYUnit
              editBlockSZUnit = blockObject(i).poly.reg.sZUnit
              editblockReghgh = Math.Round(blockObject(i).poly.reg.height, 2)
              editblockreglen = Math.Round(blockObject(i).poly.reg.length, 2)
              editBlockstartY = Math.Round(blockObject(i).poly.reg.StartY, 2)
              editBlocknumSides = blockObject(i).poly.reg.num
            End If

            ' For irregular polygons the irregularPoly flag is set, so the next recentblockupdate1
            ' rebuilds the vertex points.
            If blockObject(Block_id).poly.type = PolygonType.IRREG Then
              irregularPoly = True
              editBlockIrregHgh = blockObject(Block_id).poly.irreg.height
              editBlockIrregHghUnit = blockObject(Block_id).poly.irreg.hunit

              ' item selects which vertex's coordinates and units are loaded into the
              ' single-vertex edit fields.
              item = EditBlockModule.irregList

              editBlockIrregXUnit = blockObject(i).poly.irreg.vert(item).xunit
              editBlockIrregYUnit = blockObject(i).poly.irreg.vert(item).yunit
              editBlockIrregZUnit = blockObject(i).poly.irreg.vert(item).zunit
              editBlockIrregX = Math.Round(blockObject(i).poly.irreg.vert(item).x, 2)
              editBlockIrregY = Math.Round(blockObject(i).poly.irreg.vert(item).y, 2)
              editBlockIrregZ = Math.Round(blockObject(i).poly.irreg.vert(item).z, 2)

            End If
        End Select
        ' Heat is rounded to three decimals, one more than the sizes.
        editblockheatgenInput = Math.Round(blockObject(i).heat, 3)
        editBlockHeatGenUnit = blockObject(i).heatUnit
        editBlockColor = blockObject(i).color
        ' The search stops at the first block whose name matches the selected object.
        Exit For
      End If
    Next i
  End Sub
  ''' <summary>
  ''' Removes the drawing of each plenum block that is drawn and visible. Its data stays in
  ''' blockObject, only the surface object is deleted.
  ''' </summary>
  Public Sub hideplenumBlock1()
    Dim i As Integer

    For i = 0 To block_count - 1
      ' Blocks never drawn by recentblockupdate1 have flag unset and are skipped.
      If blockObject(i).flag Then
        If blockObject(i).visibility Then
          If blockObject(i).loc = BLOCKLOC.PLENUM Then
            ' The surface is redrawn and the selection is cleared, so the deleted graphic is not
            ' left selected.
            DesignSurface1.DeleteObject(blockObject(i).blockgraphicobject)
            Me.DesignSurface1.Invalidate()
            DesignSurface1.SelectedObject = Nothing
            ' Marking the block invisible means a second call skips it instead of deleting the
            ' same graphic again.
            blockObject(i).visibility = False
          End If

        End If
      End If
    Next i
  End Sub

End Class
