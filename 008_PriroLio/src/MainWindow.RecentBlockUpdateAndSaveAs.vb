' Applies the block edit panel to the selected block record and redraws that block, and handles
' the Save As command. recentBlockupdate copies the panel's controls into blockObject(Block_id)
' and converts the picked screen point into model coordinates. It then works out a footprint
' rectangle in drawing units, replaces the selected drawing object through createBlockObject and
' re-links the new graphic, label and vertex marker to the record. saveAsMenu_Click turns every
' display layer on and asks for a file name. It then derives the journal, .dtc and .gds paths from
' one base name, writes them through save2file and save3file, and restores the layers.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rebuilds the selected block from the edit panel. org_x and org_y are the block's reference
	''' point on the design surface, in drawing pixels. The method writes the record first, then
	''' computes blockx, blockz, blocklength and blockwidth for the footprint, then replaces the
	''' drawing object. CDbl throws on empty or non-numeric text. Fields assigned before the failing
	''' box keep their new values, and flag is not set.
	''' </summary>
	Public Sub recentBlockupdate(ByVal org_x As Double, ByVal org_y As Double)

		Dim blocklength, blockwidth As Double
		' These hold the values as entered, so each branch can restore the record after scaling
		' copies of them for drawing.
		Dim savedX, savedZ, savedLength, savedSize As Double

		' Block_id selects the record that every later step reads and writes. Name, location
		' choices and type come straight from the controls.
		blockObject(Block_id).name = editBlockName.Text
		blockObject(Block_id).loc = editBlockLocation.SelectedIndex
		blockObject(Block_id).new_loc = editblocklocnew.SelectedIndex
		blockObject(Block_id).type = editBlockType.SelectedIndex
		Dim index As Integer
        Dim blockx, blockz As Double
		Dim SelectIndex As Integer = editBlockType.SelectedIndex
		
		' The cuboid footprint's corner is its X and Z distance, and its sides are its length and
		' width.
		If (blockObject(Block_id).type = [CType].cub) Then
			blockObject(Block_id).cub.lUnit = editblockLenUnit.SelectedIndex
			blockObject(Block_id).cub.wUnit = editblockWidUnit.SelectedIndex
			blockObject(Block_id).cub.hUnit = editblockHghUnit.SelectedIndex
			blockObject(Block_id).cub.xUnit = editblockXDistUnit.SelectedIndex
			blockObject(Block_id).cub.yunit = editBlockYDistUnit.SelectedIndex
			blockObject(Block_id).cub.zUnit = editblockZDistUnit.SelectedIndex
			
			blockObject(Block_id).cub.length = CDbl(editblockLenInput.Text)
			blockObject(Block_id).cub.width = CDbl(editblockWidInput.Text)
			blockObject(Block_id).cub.height = CDbl(editblockHghInput.Text)
			
            ' Screen to model conversion: with org_x 250, Origin_x 50 and convertGraphLength 20,
            ' Xdist becomes (250 - 50) / 20 = 10. Z comes from the screen's vertical axis, org_y.
            blockObject(Block_id).cub.Xdist = (org_x - Origin_x) / convertGraphLength
            ' Y is not visible in the top-down view, so it is taken from its text box rather than
            ' from the picked point.
            blockObject(Block_id).cub.Ydist = CDbl(editBlockYDistInput.Text)
            blockObject(Block_id).cub.Zdist = (org_y - Origin_y) / convertGraphLength
			blockx = blockObject(Block_id).cub.Xdist
			blockz = blockObject(Block_id).cub.Zdist
			blocklength = blockObject(Block_id).cub.length
			blockwidth = blockObject(Block_id).cub.width
			
			' The record keeps the values in the units chosen on the panel. These copies are
			' written back after the scaled values have been read out.
			savedX = blockObject(Block_id).cub.Xdist
			savedZ = blockObject(Block_id).cub.Zdist
			savedLength = blockObject(Block_id).cub.length
			savedSize = blockObject(Block_id).cub.width
			
			' The unit index picks a factor. Index 0 leaves the value as is, 1 divides by 12, 2
			' multiplies by 3.280839895013123, and 3 and 4 use that factor divided by 100 and
			' 1000. For example, 24 with index 1 becomes 2. An index outside 0 to 4, such as -1
			' with nothing selected, matches no case and leaves the value unchanged.
			index = editblockXDistUnit.SelectedIndex
            Select Case index
                Case 0 '"fl"
                    blockObject(Block_id).cub.Xdist = 1.0# * blockObject(Block_id).cub.Xdist
                Case 1
                    blockObject(Block_id).cub.Xdist = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cub.Xdist
                Case 2
                    blockObject(Block_id).cub.Xdist = 1.0# * (3.280839895013123#) * blockObject(Block_id).cub.Xdist
                Case 3
                    blockObject(Block_id).cub.Xdist = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cub.Xdist
                Case 4
                    blockObject(Block_id).cub.Xdist = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cub.Xdist
            End Select
			
			index = editblockZDistUnit.SelectedIndex
            Select Case index
                Case 0 '"fl"
                    blockObject(Block_id).cub.Zdist = 1.0# * blockObject(Block_id).cub.Zdist
                Case 1
                    blockObject(Block_id).cub.Zdist = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cub.Zdist
                Case 2
                    blockObject(Block_id).cub.Zdist = 1.0# * (3.280839895013123#) * blockObject(Block_id).cub.Zdist
                Case 3
                    blockObject(Block_id).cub.Zdist = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cub.Zdist
                Case 4
                    blockObject(Block_id).cub.Zdist = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cub.Zdist
            End Select
			
			index = editblockLenUnit.SelectedIndex
            Select Case index
                Case 0 '"fl"
                    blockObject(Block_id).cub.length = 1.0# * blockObject(Block_id).cub.length
                Case 1
                    blockObject(Block_id).cub.length = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cub.length
                Case 2
                    blockObject(Block_id).cub.length = 1.0# * (3.280839895013123#) * blockObject(Block_id).cub.length
                Case 3
                    blockObject(Block_id).cub.length = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cub.length
                Case 4
                    blockObject(Block_id).cub.length = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cub.length
            End Select
			
			index = editblockWidUnit.SelectedIndex
            Select Case index
                Case 0 '"fl"
                    blockObject(Block_id).cub.width = 1.0# * blockObject(Block_id).cub.width
                Case 1
                    blockObject(Block_id).cub.width = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cub.width
                Case 2
                    blockObject(Block_id).cub.width = 1.0# * (3.280839895013123#) * blockObject(Block_id).cub.width
                Case 3
                    blockObject(Block_id).cub.width = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cub.width
                Case 4
                    blockObject(Block_id).cub.width = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cub.width
            End Select
			
			' The footprint uses the scaled values. Assignments made earlier to these locals are
			' overwritten here.
			blockx = blockObject(Block_id).cub.Xdist
			blockz = blockObject(Block_id).cub.Zdist
			blocklength = blockObject(Block_id).cub.length
			blockwidth = blockObject(Block_id).cub.width
			
			' The record gets its entered values back, so the next edit shows the numbers the user
			' typed, not scaled ones.
			blockObject(Block_id).cub.Xdist = savedX
			blockObject(Block_id).cub.Zdist = savedZ
            blockObject(Block_id).cub.length = savedLength
            blockObject(Block_id).cub.width = savedSize
			
		End If
		
		
		' Cylinders have three footprint layouts: vertical, horizontal in the xy plane and
		' horizontal in the yz plane.
		If (blockObject(Block_id).type = [CType].cyl) Then
			
			' The record's vert flag follows the checkbox and picks which set of controls is read
			' below.
			If (editVertCyl.Checked = True) Then
                blockObject(Block_id).cyl.vert = True
            Else
                blockObject(Block_id).cyl.vert = False
			End If
			
			
			' A vertical cylinder is read from the general cylinder controls. Its footprint is the
			' square around its circle.
			If (blockObject(Block_id).cyl.vert = True) Then
				blockObject(Block_id).cyl.hUnit = editBlockHghCylUnit.SelectedIndex
				blockObject(Block_id).cyl.xUnit = editBlockXcentUnit.SelectedIndex
				blockObject(Block_id).cyl.yUnit = editBlockYcentUnit.SelectedIndex
				blockObject(Block_id).cyl.zunit = editBlockZcentUnit.SelectedIndex
				blockObject(Block_id).cyl.rUnit = editBlockRadUnit.SelectedIndex
				
				blockObject(Block_id).cyl.height = CDbl(editBlockHgh.Text)
                blockObject(Block_id).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
                blockObject(Block_id).cyl.Ycent = CDbl(editBlockYcent.Text)
                blockObject(Block_id).cyl.zcent = (org_y - Origin_y) / convertGraphLength
				blockObject(Block_id).cyl.Rad = CDbl(editBlockRad.Text)
				
				index = editBlockXcentUnit.SelectedIndex
				
				' The same save, scale and restore pattern as the cuboid applies, here to the X
				' centre, Z centre and radius. Height is not scaled in this branch.
				savedX = blockObject(Block_id).cyl.Xcent
				savedZ = blockObject(Block_id).cyl.zcent
				savedLength = blockObject(Block_id).cyl.Rad
				
                Select Case index
                    Case 0 '"fl"
                        blockObject(Block_id).cyl.Xcent = 1.0# * blockObject(Block_id).cyl.Xcent
                    Case 1
                        blockObject(Block_id).cyl.Xcent = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.Xcent
                    Case 2
                        blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.Xcent
                    Case 3
                        blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.Xcent
                    Case 4
                        blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.Xcent
                End Select
				
				index = editBlockZcentUnit.SelectedIndex
				
                Select Case index
                    Case 0 '"fl"
                        blockObject(Block_id).cyl.zcent = 1.0# * blockObject(Block_id).cyl.zcent
                    Case 1
                        blockObject(Block_id).cyl.zcent = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.zcent
                    Case 2
                        blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.zcent
                    Case 3
                        blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.zcent
                    Case 4
                        blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.zcent
                End Select
				
                index = editBlockRadUnit.SelectedIndex
                Select Case index
                    Case 0 '"fl"
                        blockObject(Block_id).cyl.Rad = 1.0# * blockObject(Block_id).cyl.Rad
                    Case 1
                        blockObject(Block_id).cyl.Rad = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.Rad
                    Case 2
                        blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.Rad
                    Case 3
                        blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.Rad
                    Case 4
                        blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.Rad
                End Select
				
                ' Bounding square of the circle: Xcent 5, zcent 4 and Rad 2 give a corner at (3,
                ' 2) and sides of 4 by 4.
                blockx = blockObject(Block_id).cyl.Xcent - blockObject(Block_id).cyl.Rad
                blockz = blockObject(Block_id).cyl.zcent - blockObject(Block_id).cyl.Rad
                blocklength = 2.0# * blockObject(Block_id).cyl.Rad
                blockwidth = 2.0# * blockObject(Block_id).cyl.Rad
				
				
				blockObject(Block_id).cyl.Xcent = savedX
				blockObject(Block_id).cyl.zcent = savedZ
                blockObject(Block_id).cyl.Rad = savedLength
            Else 'horizontal
                ' The plane index from the combo box is compared against PLANEd.xy and PLANEd.yz.
                ' Any other value matches neither block, so the footprint stays at its initial
                ' zeros.
                blockObject(Block_id).cyl.plane = editblockplane.SelectedIndex
                If (blockObject(Block_id).cyl.plane = PLANEd.xy) Then
				
                    blockObject(Block_id).cyl.hUnit = editcylxyplanehunit.SelectedIndex
                    blockObject(Block_id).cyl.xUnit = editcylxyplanexunit.SelectedIndex
                    blockObject(Block_id).cyl.yUnit = editcylxyplaneyunit.SelectedIndex
                    blockObject(Block_id).cyl.zunit = editcylxyplanezunit.SelectedIndex
                    blockObject(Block_id).cyl.rUnit = editcylxyplanerunit.SelectedIndex

                    blockObject(Block_id).cyl.height = CDbl(editcylxyplanehinput.Text)
                    blockObject(Block_id).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
                    ' When new_loc is 4 the Y centre comes from one text box, otherwise from the
                    ' one ending in New. Both plane branches use this choice.
                    If blockObject(Block_id).new_loc = 4 Then
                        blockObject(Block_id).cyl.Ycent = CDbl(editcylxyplaneyinput.Text)
                    Else
                        blockObject(Block_id).cyl.Ycent = CDbl(editcylxyplaneyinputNew.Text)
                    End If
                    blockObject(Block_id).cyl.zcent = (org_y - Origin_y) / convertGraphLength
                    blockObject(Block_id).cyl.Rad = CDbl(editcylxyplanerinput.Text)


                    index = editcylxyplanexunit.SelectedIndex

                    savedX = blockObject(Block_id).cyl.Xcent
                    savedZ = blockObject(Block_id).cyl.zcent
                    savedLength = blockObject(Block_id).cyl.Rad
                    ' Height is saved as well because this layout scales it, and it becomes one
                    ' side of the footprint.
                    savedSize = blockObject(Block_id).cyl.height

                    Select Case index
                        Case 0 '"fl"
                            blockObject(Block_id).cyl.Xcent = 1.0# * blockObject(Block_id).cyl.Xcent
                        Case 1
                            blockObject(Block_id).cyl.Xcent = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.Xcent
                        Case 2
                            blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.Xcent
                        Case 3
                            blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.Xcent
                        Case 4
                            blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.Xcent
                    End Select

                    index = editcylxyplanezunit.SelectedIndex

                    Select Case index
                        Case 0 '"fl"
                            blockObject(Block_id).cyl.zcent = 1.0# * blockObject(Block_id).cyl.zcent
                        Case 1
                            blockObject(Block_id).cyl.zcent = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.zcent
                        Case 2
                            blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.zcent
                        Case 3
                            blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.zcent
                        Case 4
                            blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.zcent
                    End Select

                    index = editcylxyplanerunit.SelectedIndex

                    Select Case index
                        Case 0 '"fl"
                            blockObject(Block_id).cyl.Rad = 1.0# * blockObject(Block_id).cyl.Rad
                        Case 1
                            blockObject(Block_id).cyl.Rad = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.Rad
                        Case 2
                            blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.Rad
                        Case 3
                            blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.Rad
                        Case 4
                            blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.Rad
                    End Select

                    index = editcylxyplanehunit.SelectedIndex

                    Select Case index
                        Case 0 '"fl"
                            blockObject(Block_id).cyl.height = 1.0# * blockObject(Block_id).cyl.height
                        Case 1
                            blockObject(Block_id).cyl.height = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.height
                        Case 2
                            blockObject(Block_id).cyl.height = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.height
                        Case 3
                            blockObject(Block_id).cyl.height = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.height
                        Case 4
                            blockObject(Block_id).cyl.height = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.height
                    End Select

                    ' In the xy layout the circle is centred on X and the length runs along Z.
                    ' Xcent 5, zcent 1, Rad 2 and height 6 give a corner at (3, 1) and a size of 4
                    ' along X by 6 along Z.
                    blockx = blockObject(Block_id).cyl.Xcent - blockObject(Block_id).cyl.Rad
                    blockz = blockObject(Block_id).cyl.zcent
                    blocklength = 2.0# * blockObject(Block_id).cyl.Rad
                    blockwidth = blockObject(Block_id).cyl.height


                    blockObject(Block_id).cyl.Xcent = savedX
                    blockObject(Block_id).cyl.zcent = savedZ
                    blockObject(Block_id).cyl.Rad = savedLength
                    blockObject(Block_id).cyl.height = savedSize
                End If
                ' This is a separate If rather than an ElseIf. Because the plane values differ, at
                ' most one of the two runs.
                If (blockObject(Block_id).cyl.plane = PLANEd.yz) Then
                    blockObject(Block_id).cyl.hUnit = editcylyzplanehunit.SelectedIndex
                    blockObject(Block_id).cyl.xUnit = editcylyzplanexunit.SelectedIndex
                    blockObject(Block_id).cyl.yUnit = editcylyzplaneyunit.SelectedIndex
                    blockObject(Block_id).cyl.zunit = editcylyzplanezunit.SelectedIndex
                    blockObject(Block_id).cyl.rUnit = editcylyzplanerunit.SelectedIndex

                    blockObject(Block_id).cyl.height = CDbl(editcylyzplanehinput.Text)
                    blockObject(Block_id).cyl.Xcent = (org_x - Origin_x) / convertGraphLength
                    If blockObject(Block_id).new_loc = 4 Then
                        blockObject(Block_id).cyl.Ycent = CDbl(editcylyzplaneyinput.Text)
                    Else
                        blockObject(Block_id).cyl.Ycent = CDbl(editcylyzplaneyinputNew.Text)
                    End If
                    blockObject(Block_id).cyl.zcent = (org_y - Origin_y) / convertGraphLength
                    blockObject(Block_id).cyl.Rad = CDbl(editcylyzplanerinput.Text)


                    index = editcylyzplanexunit.SelectedIndex

                    savedX = blockObject(Block_id).cyl.Xcent
                    savedZ = blockObject(Block_id).cyl.zcent
                    savedLength = blockObject(Block_id).cyl.Rad
                    savedSize = blockObject(Block_id).cyl.height

                    Select Case index
                        Case 0 '"fl"
                            blockObject(Block_id).cyl.Xcent = 1.0# * blockObject(Block_id).cyl.Xcent
                        Case 1
                            blockObject(Block_id).cyl.Xcent = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.Xcent
                        Case 2
                            blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.Xcent
                        Case 3
                            blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.Xcent
                        Case 4
                            blockObject(Block_id).cyl.Xcent = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.Xcent
                    End Select

                    index = editcylyzplanezunit.SelectedIndex

                    Select Case index
                        Case 0 '"fl"
                            blockObject(Block_id).cyl.zcent = 1.0# * blockObject(Block_id).cyl.zcent
                        Case 1
                            blockObject(Block_id).cyl.zcent = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.zcent
                        Case 2
                            blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.zcent
                        Case 3
                            blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.zcent
                        Case 4
                            blockObject(Block_id).cyl.zcent = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.zcent
                    End Select

                    index = editcylyzplanerunit.SelectedIndex

                    Select Case index
                        Case 0 '"fl"
                            blockObject(Block_id).cyl.Rad = 1.0# * blockObject(Block_id).cyl.Rad
                        Case 1
                            blockObject(Block_id).cyl.Rad = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.Rad
                        Case 2
                            blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.Rad
                        Case 3
                            blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.Rad
                        Case 4
                            blockObject(Block_id).cyl.Rad = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.Rad
                    End Select

                    index = editcylyzplanehunit.SelectedIndex

                    Select Case index
                        Case 0 '"fl"
                            blockObject(Block_id).cyl.height = 1.0# * blockObject(Block_id).cyl.height
                        Case 1
                            blockObject(Block_id).cyl.height = 1.0# * (1.0# / 12.0#) * blockObject(Block_id).cyl.height
                        Case 2
                            blockObject(Block_id).cyl.height = 1.0# * (3.280839895013123#) * blockObject(Block_id).cyl.height
                        Case 3
                            blockObject(Block_id).cyl.height = 1.0# * (3.280839895013123# / 100.0#) * blockObject(Block_id).cyl.height
                        Case 4
                            blockObject(Block_id).cyl.height = 1.0# * (3.280839895013123# / 1000.0#) * blockObject(Block_id).cyl.height
                    End Select

                    ' In the yz layout the roles swap: the length runs along X from Xcent, and the
                    ' circle is centred on Z. Xcent 5, zcent 4, Rad 2 and height 6 give a corner
                    ' at (5, 2) and a size of 6 by 4.
                    blockx = blockObject(Block_id).cyl.Xcent
                    blockz = blockObject(Block_id).cyl.zcent - blockObject(Block_id).cyl.Rad
                    blocklength = blockObject(Block_id).cyl.height
                    blockwidth = 2.0# * blockObject(Block_id).cyl.Rad


                    blockObject(Block_id).cyl.Xcent = savedX
                    blockObject(Block_id).cyl.zcent = savedZ
                    blockObject(Block_id).cyl.Rad = savedLength
                    blockObject(Block_id).cyl.height = savedSize
                End If
            End If
		End If
		
		
		' Polygons are either regular, described by side count and start point, or irregular,
		' described by a vertex list held in the record.
		If (blockObject(Block_id).type = [CType].poly) Then
			
            If (regularPoly.Checked = True) Then
                ' poly.type stores 0 for regular and 1 for irregular. It is passed to
                ' createBlockObject so it draws the right shape.
                blockObject(Block_id).poly.type = 0
				
                blockObject(Block_id).poly.reg.sXUnit = editBlockSXUnit.SelectedIndex
                blockObject(Block_id).poly.reg.sYUnit = editBlockSYUnit.SelectedIndex
                blockObject(Block_id).poly.reg.sZUnit = editBlockSZUnit.SelectedIndex
                blockObject(Block_id).poly.reg.hUnit = editBlockHghregUnit.SelectedIndex
                blockObject(Block_id).poly.reg.lUnit = editblockreglenunit.SelectedIndex

                ' The side count goes through CDbl, so a fractional entry is accepted here without
                ' checking.
                blockObject(Block_id).poly.reg.num = CDbl(editBlocknumSides.Text)
                blockObject(Block_id).poly.reg.height = CDbl(editblockReghgh.Text)
                blockObject(Block_id).poly.reg.length = CDbl(editblockreglen.Text)
                blockObject(Block_id).poly.reg.startX = (org_x - Origin_x) / convertGraphLength
                blockObject(Block_id).poly.reg.StartY = CDbl(editBlockstartY.Text)
                blockObject(Block_id).poly.reg.startz = (org_y - Origin_y) / convertGraphLength
                savedX = blockObject(Block_id).poly.reg.startX
                savedZ = blockObject(Block_id).poly.reg.startz
                savedLength = blockObject(Block_id).poly.reg.length
			
                ' This branch converts with returnToFeet, which is given the selected unit item
                ' rather than its index, instead of the inline Select Case tables.
                blockObject(Block_id).poly.reg.startX = returnToFeet(savedX, editBlockSXUnit.SelectedItem)
                blockObject(Block_id).poly.reg.startz = returnToFeet(savedZ, editBlockSZUnit.SelectedItem)
                blockObject(Block_id).poly.reg.length = returnToFeet(savedLength, editblockreglenunit.SelectedItem)
				
                blockx = blockObject(Block_id).poly.reg.startX
                blockz = blockObject(Block_id).poly.reg.startz
                blocklength = blockObject(Block_id).poly.reg.length
                ' The footprint is a square whose side is the polygon's length, placed at the
                ' start point.
                blockwidth = blockObject(Block_id).poly.reg.length
				
                blockObject(Block_id).poly.reg.startX = savedX
                blockObject(Block_id).poly.reg.startz = savedZ
                blockObject(Block_id).poly.reg.length = savedLength
            End If
			
            ' blockx, blockz, blocklength and blockwidth are not set for irregular polygons and
            ' stay zero. The shape comes from poly.pts instead.
            If (irregularPoly.Checked = True) Then
                blockObject(Block_id).poly.type = 1
                blockObject(Block_id).poly.irreg.num = irregList.Items.Count
                blockObject(Block_id).poly.irreg.height = CDbl(editBlockIrregHgh.Text)
                blockObject(Block_id).poly.irreg.hunit = editBlockIrregHghUnit.SelectedIndex
                ' pts is resized to one entry per list item, and any earlier points are discarded.
                ' poly.irreg.vert must hold at least that many vertices.
                ReDim blockObject(Block_id).poly.pts(irregList.Items.Count - 1)

                For i As Integer = 0 To irregList.Items.Count - 1
                    ' Each vertex is converted back to drawing pixels, the reverse of the org_x
                    ' conversion above. A vertex at 10 with convertGraphLength 20 and Origin_x 50
                    ' lands at 10 * 20 + 50 = 250.
                    blockObject(Block_id).poly.pts(i).X = (returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).x, blockObject(Block_id).poly.irreg.vert(i).xunit) * convertGraphLength) + Origin_x
                    blockObject(Block_id).poly.pts(i).Y = (returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).z, blockObject(Block_id).poly.irreg.vert(i).zunit) * convertGraphLength) + Origin_y
                Next

                ' Only one vertex marker exists at a time. Any previous one is removed from the
                ' surface before a new one is made.
                If dummyblock IsNot Nothing Then
                    DesignSurface1.DeleteObject(dummyblock)
                    dummyblock = Nothing
                End If

                ' The marker is drawn at the vertex selected in irregList. This needs a selection,
                ' since SelectedIndex -1 would index outside pts.
                dummyblock = drawCircle(blockObject(Block_id).poly.pts(irregList.SelectedIndex).X, blockObject(Block_id).poly.pts(irregList.SelectedIndex).Y)
			End If
		End If
		
        ' Heat generation and flow rate are stored in the units chosen on the panel, without
        ' conversion.
        blockObject(Block_id).heat = CDbl(editblockheatgenInput.Text)
        blockObject(Block_id).heatUnit = editBlockHeatGenUnit.SelectedIndex
		
        blockObject(Block_id).flowUnit = editblockflowRateUnit.SelectedIndex
        blockObject(Block_id).flow = CDbl(editblockflowRate.Text)
		
		blockObject(Block_id).color = editBlockColor.BackColor
		' CheckState is non-zero for both Checked and Indeterminate, so either one counts as true.
		blockObject(Block_id).fill = (editBlockFill.CheckState <> 0)
		blockObject(Block_id).visible = (editBlockVisible.CheckState <> 0)
		
		' The footprint is turned from model units into drawing pixels. For example, 4 * 20 gives
		' 80 pixels.
		blockx = blockx * convertGraphLength
		blockz = blockz * convertGraphLength
        blocklength = blocklength * convertGraphLength
        blockwidth = blockwidth * convertGraphLength
		
		
		'Call this method to create the new block
		DesignSurface1.DeleteSelectedObject()
        Dim toggleName As Boolean
        ' When the location index is 1, toggleName is true and is passed as the last argument to
        ' createBlockObject.
        If blockObject(Block_id).loc = 1 Then toggleName = True Else toggleName = False
        ' The old selected object was removed just above, so the block is replaced rather than
        ' duplicated on the surface.
        createBlockObject(blockx, blockz, blocklength, blockwidth, blockObject(Block_id).color, blockObject(Block_id).type, blockObject(Block_id).name, blockObject(Block_id).poly.reg.num, blockObject(Block_id).poly.type, blockObject(Block_id).poly.pts, blockObject(Block_id).cyl.vert, blockObject(Block_id).cyl.plane, toggleName)


        ' The vertex marker, if there is one, is added after the new block and the surface is
        ' repainted. A marker left from an earlier edit is re-added here too.
        If dummyblock IsNot Nothing Then
            DesignSurface1.drawingObjects.Add(dummyblock)
            DesignSurface1.Invalidate()
        End If
		
        ' gObject is read right after createBlockObject and taken as the new graphic. Its Count is
        ' set to Block_id, which links the drawing back to this record.
        gObject.Count = Block_id
		blockObject(Block_id).blockgraphicobject = gObject


		' Any old label is removed from the surface on every update, whatever the location
		' setting.
		If blockObject(Block_id).textobject IsNot Nothing Then DesignSurface1.DeleteObject(blockObject(Block_id).textobject)

        ' A label is created only when new_loc is 3. It is placed at the new graphic's X and Y,
        ' carries Block_id, and is marked with the type and name strings shown.
        If blockObject(Block_id).new_loc = 3 Then
            blockObject(Block_id).textobject = Nothing
            blockObject(Block_id).textobject = Me.addText(blockObject(Block_id).blockgraphicobject.X, blockObject(Block_id).blockgraphicobject.Y)
            blockObject(Block_id).textobject.Count = Block_id
            blockObject(Block_id).textobject.Type = "GRID"
            blockObject(Block_id).textobject.Name = "PDUB"
			DesignSurface1.drawingObjects.Add(blockObject(Block_id).textobject)
			DesignSurface1.Invalidate()
			
		End If		
		' flag is set last, so it is true only when every parse and redraw step above has
		' finished.
		blockObject(Block_id).flag = True
		
	End Sub

	''' <summary>
	''' Handles Save As. The base name chosen in the dialog produces three sibling files in the
	''' chosen folder, with the extensions jou, dtc and gds.
	''' </summary>
	Public Sub saveAsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveAsMenu.Click
		' The nine layer states are captured here so that both the cancel and the save paths can
		' put them back.
		Dim value1 As Boolean = onCRAC.Checked
		Dim value2 As Boolean = showRack.Checked
		Dim value3 As Boolean = showTile.Checked
		Dim value4 As Boolean = showBaffle.Checked
		Dim value5 As Boolean = showBlock.Checked
		Dim value6 As Boolean = showCable.Checked
		Dim value7 As Boolean = showGrill.Checked
		Dim value8 As Boolean = showRoom.Checked
		Dim value9 As Boolean = showPlenum.Checked
		' All nine layer toggles are switched on before the dialog opens, and they are put back to
		' their earlier states whether the user saves or cancels.
		onCRAC.Checked = True
		showRack.Checked = True
		showTile.Checked = True
		showBaffle.Checked = True
		showBlock.Checked = True
		showCable.Checked = True
		showGrill.Checked = True
		showRoom.Checked = True
		showPlenum.Checked = True
		
		' Reset clears settings left from earlier uses of the shared dialog before the filter and
		' default extension are set.
		SaveFileDialog1.Reset()
		SaveFileDialog1.Filter = "Model Files(*.gds)|*.gds"
		SaveFileDialog1.DefaultExt = "Models"
        Dim f5name As String
        Dim fga As String = fname
		' On cancel nothing is written. The display modes are set, objects and ducts are
		' regenerated, the room is selected and refreshed, and the layers are restored before
		' leaving.
		If (Not (Me.SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK)) Then
			dis_mode2 = 1
			dis_mode1 = 0
			Me.updating_obj()
			Me.GenrateDuctAll()
			DesignSurface1.SelectedObject = roomGraphicobject
			Me.editroomupdate()
			onCRAC.Checked = value1
			showRack.Checked = value2
			showTile.Checked = value3
			showBaffle.Checked = value4
			showBlock.Checked = value5
			showCable.Checked = value6
			showGrill.Checked = value7
			showRoom.Checked = value8
			showPlenum.Checked = value9
			Exit Sub
		End If
		' Mono's dialog separates the folders with "/"; MONO_IOMAP reads the backslashes below.
		f3name = Me.SaveFileDialog1.FileName.Replace("/", "\")
		' The dialog returns a full path, so the last backslash splits the folder from the file
		' name.
		Dim len1 As String = f3name.Substring(0, f3name.LastIndexOf("\"))
		' Base name derivation: the full path "C:\work\my room.gds" loses its last four
		' characters, then everything up to the last backslash, giving "my room".
		tName = f3name
		tName = tName.Remove(tName.Length - 4, 4)
		Dim indx As Integer = tName.LastIndexOf("\")
		tName = tName.Remove(0, indx + 1)
		' Spaces become underscores, so the files written below use "my_room" even if the user
		' typed a space.
		tName = tName.Replace(" ", "_")
		' The window title shows the new base name after the application name, version and company
		' strings.
		Me.Text = getAppName() & " " & getVersionString() & " " & getCompany() & "     " & tName
		' f2name ends with a dot so each extension can be appended. For the example path, fname is
		' "C:\work\my_room.jou", f2name is "C:\work\my_room.dtc" and f3name is
		' "C:\work\my_room.gds".
		f2name = len1 & "\" & tName & "."
		fname = f2name & "jou"
        Dim fgb As String = fname
        Dim f2namet As String = f2name
		f2name = f2name & "dtc"
		f3name = f2namet & "gds"
		Dim f1name As String = fname
		Dim f4name As String = f3name
		f5name = System.IO.Directory.GetCurrentDirectory() & "\test\bin\para.jou"
		' fga holds the journal path from before the dialog. If the new path differs, the stored
		' simulation location and name are cleared and both display modes are set to 0.
		If fga <> fgb Then
			SimLoc = ""
			SimName = ""
			dis_mode1 = 0
			dis_mode2 = 0
		End If
		' Both writers take no arguments, so they run only after fname, f2name and f3name hold the
		' new paths. They run while all layers are still switched on.
		save2file()
		save3file()
		' The layers go back to their earlier states only after both files have been written.
		onCRAC.Checked = value1
		showRack.Checked = value2
		showTile.Checked = value3
		showBaffle.Checked = value4
		showBlock.Checked = value5
		showCable.Checked = value6
		showGrill.Checked = value7
		showRoom.Checked = value8
		showPlenum.Checked = value9
	End Sub
	
End Class
