' Snaps the selected block's position and size to the drawing grid, and draws placeholder
' rectangles on the two design surfaces. SnaptheBlock picks the edit boxes that match the block's
' shape. For each value it converts the text to a base length, subtracts the surface offset (sdx,
' sdy or sdz divided by convertGraphLength) and snaps it along one axis. It then converts the
' value back to the chosen unit and writes it into the box it came from. The draw methods each
' build a filled RectangleGraphic, keep it in a form field and add it to a surface's
' drawingObjects list. changePerformdata copies the performance curve held by CracSpeciModule into
' the current crackObject entry.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Soap.SoapFormatter
Imports System.Runtime.Serialization.Formatters
Imports System.Drawing
Imports System.ComponentModel
Imports System
Imports System.Windows.Forms
Imports PriroLio.PriroLiobar
Imports PriroLio.GraphicObjects
Imports PriroLio.DesignSurface
Imports PriroLio.MainWindow
Imports PriroLio.DesignSurface.ToolbarItems
Imports PriroLio.DesignSurface.ItemList


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Declaration"

#End Region

#Region "General Functions"
    ''' <summary>
    ''' Works only on form state: it reads and writes the block edit boxes, or the vertex data of an
    ''' irregular polygon. The block is looked up by Block_id, so Block_id must index the selected
    ''' block in blockObject. Each value takes the same path: returntofeetindex, then the offset is
    ''' subtracted, then snapToGrid on axis 0, 1 or 2, then returnUsingUnit, then back to the same
    ''' box.
    ''' </summary>
    Public Sub SnaptheBlock()
        ' Nothing is changed unless a design-surface object is selected and its Type string is
        ' "BLOCK".
        If DesignSurface1.SelectedObject IsNot Nothing Then
            If DesignSurface1.SelectedObject.Type = "BLOCK" Then
                ' Rectangle branch: the position is snapped on all three axes and length and width
                ' on x and z; height is snapped only in the case described below.
                If blockObject(Block_id).type = BLOCKctype.rectangle Then
                    Dim X, Y, Z As Double
                    Dim L, W, H As Double
                    ' Each box is read with its own unit combo, so mixed units across boxes are
                    ' fine; everything is compared in one base length here.
                    X = returntofeetindex(editblockXDistInput.Text, editblockXDistUnit.SelectedIndex)
                    Y = returntofeetindex(editBlockYDistInput.Text, editBlockYDistUnit.SelectedIndex)
                    Z = returntofeetindex(editblockZDistInput.Text, editblockZDistUnit.SelectedIndex)
                    L = returntofeetindex(editblockLenInput.Text, editblockLenUnit.SelectedIndex)
                    W = returntofeetindex(editblockWidInput.Text, editblockWidUnit.SelectedIndex)
                    H = returntofeetindex(editblockHghInput.Text, editblockHghUnit.SelectedIndex)

                    ' The offset is in surface units, so it is divided by convertGraphLength
                    ' first. For example, with X = 12.3, sdx = 6 and convertGraphLength = 20,
                    ' snapToGrid gets 12.3 - 0.3 = 12.0 on axis 0.
                    X = snapToGrid(X - sdx / convertGraphLength, 0)
                    X = returnUsingUnit(X, editblockXDistUnit.SelectedIndex)
                    editblockXDistInput.Text = X

                    ' Y is snapped only when editBlockLocation is at index 0. Otherwise it is only
                    ' converted back to its unit, so it keeps its value and is rewritten in the
                    ' same unit.
                    If editBlockLocation.SelectedIndex = 0 Then
                        Y = snapToGrid(Y - sdy / convertGraphLength, 1)
                    End If
                    Y = returnUsingUnit(Y, editBlockYDistUnit.SelectedIndex)
                    editBlockYDistInput.Text = Y

                    Z = snapToGrid(Z - sdz / convertGraphLength, 2)
                    Z = returnUsingUnit(Z, editblockZDistUnit.SelectedIndex)
                    editblockZDistInput.Text = Z

                    ' Length uses the x offset and the x grid axis, the same pair as the X
                    ' position.
                    L = snapToGrid(L - sdx / convertGraphLength, 0)
                    L = returnUsingUnit(L, editblockLenUnit.SelectedIndex)
                    editblockLenInput.Text = L

                    ' Width is matched to the z offset and axis 2, in line with Z.
                    W = snapToGrid(W - sdz / convertGraphLength, 2)
                    W = returnUsingUnit(W, editblockWidUnit.SelectedIndex)
                    editblockWidInput.Text = W

                    ' Height uses the same rule as Y: it is snapped on axis 1 only at location
                    ' index 0.
                    If editBlockLocation.SelectedIndex = 0 Then
                        H = snapToGrid(H - sdy / convertGraphLength, 1)
                    End If
                    H = returnUsingUnit(H, editblockHghUnit.SelectedIndex)
                    editblockHghInput.Text = H
                End If
                ' The cylinder case uses a different set of edit boxes, picked by cyl.vert and,
                ' for horizontal cylinders, by cyl.plane.
                If blockObject(Block_id).type = BLOCKctype.cylinder Then
                    If blockObject(Block_id).cyl.vert = True Then
                        Dim X, Y, Z As Double
                        Dim rad, H As Double
                        X = returntofeetindex(editBlockXcent.Text, editBlockXcentUnit.SelectedIndex)
                        Y = returntofeetindex(editBlockYcent.Text, editBlockYcentUnit.SelectedIndex)
                        Z = returntofeetindex(editBlockZcent.Text, editBlockZcentUnit.SelectedIndex)
                        rad = returntofeetindex(editBlockRad.Text, editBlockRadUnit.SelectedIndex)
                        H = returntofeetindex(editBlockHgh.Text, editBlockHghCylUnit.SelectedIndex)

                        X = snapToGrid(X - sdx / convertGraphLength, 0)
                        X = returnUsingUnit(X, editBlockXcentUnit.SelectedIndex)
                        editBlockXcent.Text = X

                        If editBlockLocation.SelectedIndex = 0 Then
                            Y = snapToGrid(Y - sdy / convertGraphLength, 1)
                        End If
                        Y = returnUsingUnit(Y, editBlockYcentUnit.SelectedIndex)
                        editBlockYcent.Text = Y

                        Z = snapToGrid(Z - sdz / convertGraphLength, 2)
                        Z = returnUsingUnit(Z, editBlockZcentUnit.SelectedIndex)
                        editBlockZcent.Text = Z

                        ' For a vertical cylinder the radius is snapped with the x offset on axis
                        ' 0. The height follows the Y rule.
                        rad = snapToGrid(rad - sdx / convertGraphLength, 0)
                        rad = returnUsingUnit(rad, editBlockRadUnit.SelectedIndex)
                        editBlockRad.Text = rad

                        If editBlockLocation.SelectedIndex = 0 Then
                            H = snapToGrid(H - sdy / convertGraphLength, 1)
                        End If
                        H = returnUsingUnit(H, editBlockHghCylUnit.SelectedIndex)
                        editBlockHgh.Text = H
                    Else
                        ' The xy and yz checks are separate If blocks, not ElseIf. A plane value
                        ' that is neither of the two leaves every horizontal-cylinder box as it
                        ' was.
                        If blockObject(Block_id).cyl.plane = PLANEd.xy Then
                            Dim X, Y, Z As Double
                            Dim rad, H As Double
                            X = returntofeetindex(editcylxyplanexinput.Text, editcylxyplanexunit.SelectedIndex)
                            Y = returntofeetindex(editcylxyplaneyinput.Text, editcylxyplaneyunit.SelectedIndex)
                            Z = returntofeetindex(editcylxyplanezinput.Text, editcylxyplanezunit.SelectedIndex)
                            rad = returntofeetindex(editcylxyplanerinput.Text, editcylxyplanerunit.SelectedIndex)
                            H = returntofeetindex(editcylxyplanehinput.Text, editcylxyplanehunit.SelectedIndex)
                            X = snapToGrid(X - sdx / convertGraphLength, 0)
                            X = returnUsingUnit(X, editcylxyplanexunit.SelectedIndex)
                            editcylxyplanexinput.Text = X
                            If editBlockLocation.SelectedIndex = 0 Then
                                Y = snapToGrid(Y - sdy / convertGraphLength, 1)
                            End If
                            Y = returnUsingUnit(Y, editcylxyplaneyunit.SelectedIndex)
                            editcylxyplaneyinput.Text = Y

                            Z = snapToGrid(Z - sdz / convertGraphLength, 2)
                            Z = returnUsingUnit(Z, editcylxyplanezunit.SelectedIndex)
                            editcylxyplanezinput.Text = Z

                            ' Here the radius is snapped with the y offset on axis 1, and only at
                            ' location index 0, so it follows the Y rule rather than the x axis.
                            If editBlockLocation.SelectedIndex = 0 Then
                                rad = snapToGrid(rad - sdy / convertGraphLength, 1)
                            End If
                            rad = returnUsingUnit(rad, editcylxyplanerunit.SelectedIndex)

                            editcylxyplanerinput.Text = rad

                            ' The height of a horizontal cylinder is never snapped. It only makes
                            ' a round trip through its unit.
                            H = returnUsingUnit(H, editcylxyplanehunit.SelectedIndex)
                            editcylxyplanehinput.Text = H

                        End If
                        ' The yz-plane cylinder repeats the xy-plane steps on its own set of
                        ' boxes.
                        If blockObject(Block_id).cyl.plane = PLANEd.yz Then
                            Dim X, Y, Z As Double
                            Dim rad, H As Double
                            X = returntofeetindex(editcylyzplanexinput.Text, editcylyzplanexunit.SelectedIndex)
                            Y = returntofeetindex(editcylyzplaneyinput.Text, editcylyzplaneyunit.SelectedIndex)
                            Z = returntofeetindex(editcylyzplanezinput.Text, editcylyzplanezunit.SelectedIndex)
                            rad = returntofeetindex(editcylyzplanerinput.Text, editcylyzplanerunit.SelectedIndex)
                            H = returntofeetindex(editcylyzplanehinput.Text, editcylyzplanehunit.SelectedIndex)

                            X = snapToGrid(X - sdx / convertGraphLength, 0)
                            X = returnUsingUnit(X, editcylyzplanexunit.SelectedIndex)
                            editcylyzplanexinput.Text = X

                            If editBlockLocation.SelectedIndex = 0 Then
                                Y = snapToGrid(Y - sdy / convertGraphLength, 1)
                            End If
                            Y = returnUsingUnit(Y, editcylyzplaneyunit.SelectedIndex)
                            editcylyzplaneyinput.Text = Y

                            Z = snapToGrid(Z - sdz / convertGraphLength, 2)
                            Z = returnUsingUnit(Z, editcylyzplanezunit.SelectedIndex)
                            editcylyzplanezinput.Text = Z

                            If editBlockLocation.SelectedIndex = 0 Then
                                rad = snapToGrid(rad - sdy / convertGraphLength, 1)
                            End If
                            rad = returnUsingUnit(rad, editcylyzplanerunit.SelectedIndex)

                            editcylyzplanerinput.Text = rad

                            H = returnUsingUnit(H, editcylyzplanehunit.SelectedIndex)
                            editcylyzplanehinput.Text = H
                        End If
                    End If
                End If
                ' A regular polygon follows the rectangle steps: start point on three axes, side
                ' length on x, height by the Y rule.
                If blockObject(Block_id).type = BLOCKctype.polygon Then
                    If blockObject(Block_id).poly.type = BLOCKptype.regularpoly Then
                        Dim X, Y, Z As Double
                        Dim L, H As Double
                        X = returntofeetindex(editblockstartX.Text, editBlockSXUnit.SelectedIndex)
                        Y = returntofeetindex(editBlockstartY.Text, editBlockSYUnit.SelectedIndex)
                        Z = returntofeetindex(editBlockstartZ.Text, editBlockSZUnit.SelectedIndex)
                        L = returntofeetindex(editblockreglen.Text, editblockreglenunit.SelectedIndex)
                        H = returntofeetindex(editblockReghgh.Text, editBlockHghregUnit.SelectedIndex)

                        X = snapToGrid(X - sdx / convertGraphLength, 0)
                        X = returnUsingUnit(X, editBlockSXUnit.SelectedIndex)
                        editblockstartX.Text = X

                        If editBlockLocation.SelectedIndex = 0 Then
                            Y = snapToGrid(Y - sdy / convertGraphLength, 1)
                        End If
                        Y = returnUsingUnit(Y, editBlockSYUnit.SelectedIndex)
                        editBlockstartY.Text = Y

                        Z = snapToGrid(Z - sdz / convertGraphLength, 2)
                        Z = returnUsingUnit(Z, editBlockSZUnit.SelectedIndex)
                        editBlockstartZ.Text = Z

                        L = snapToGrid(L - sdx / convertGraphLength, 0)
                        L = returnUsingUnit(L, editblockreglenunit.SelectedIndex)
                        editblockreglen.Text = L

                        If editBlockLocation.SelectedIndex = 0 Then
                            H = snapToGrid(H - sdy / convertGraphLength, 1)
                        End If
                        H = returnUsingUnit(H, editBlockHghregUnit.SelectedIndex)
                        editblockReghgh.Text = H
                    End If
                    ' An irregular polygon's vertices are read from and written to blockObject,
                    ' not text boxes, using each vertex's own stored x, y and z units.
                    If blockObject(Block_id).poly.type = BLOCKptype.irregularpoly Then
                        Dim X, Y, Z As Double
                        Dim H As Double
                        Dim irreg_num As Integer = blockObject(Block_id).poly.irreg.num
                        Dim i As Integer
                        ' Runs irreg.num times, from vertex 0 to num - 1; a count of zero snaps no
                        ' vertex. Each snapped coordinate is stored back in that vertex's unit.
                        For i = 0 To irreg_num - 1
                            X = returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).x, blockObject(Block_id).poly.irreg.vert(i).xunit)
                            Y = returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).y, blockObject(Block_id).poly.irreg.vert(i).yunit)
                            Z = returntofeetindex(blockObject(Block_id).poly.irreg.vert(i).z, blockObject(Block_id).poly.irreg.vert(i).zunit)


                            X = snapToGrid(X - sdx / convertGraphLength, 0)
                            X = returnUsingUnit(X, blockObject(Block_id).poly.irreg.vert(i).xunit)
                            blockObject(Block_id).poly.irreg.vert(i).x = X

                            If editBlockLocation.SelectedIndex = 0 Then
                                Y = snapToGrid(Y - sdy / convertGraphLength, 1)
                            End If
                            Y = returnUsingUnit(Y, blockObject(Block_id).poly.irreg.vert(i).yunit)
                            blockObject(Block_id).poly.irreg.vert(i).y = Y

                            Z = snapToGrid(Z - sdz / convertGraphLength, 2)
                            Z = returnUsingUnit(Z, blockObject(Block_id).poly.irreg.vert(i).zunit)
                            blockObject(Block_id).poly.irreg.vert(i).z = Z

                        Next
                        ' The shared extrusion height is snapped once, after the vertex loop, by
                        ' the same location-index rule as Y.
                        H = returntofeetindex(editBlockIrregHgh.Text, editBlockIrregHghUnit.SelectedIndex)
                        If editBlockLocation.SelectedIndex = 0 Then
                            H = snapToGrid(H - sdy / convertGraphLength, 1)
                        End If
                        H = returnUsingUnit(H, editBlockIrregHghUnit.SelectedIndex)
                        editBlockIrregHgh.Text = H

                        ' Refreshes the vertex text boxes from the row selected in irregList. That
                        ' index goes straight into vert, so this is skipped when no row is selected.
                        Dim id As Integer = irregList.SelectedIndex

                        If id >= 0 Then
                            editBlockIrregX.Text = blockObject(Block_id).poly.irreg.vert(id).x
                            editBlockIrregY.Text = blockObject(Block_id).poly.irreg.vert(id).y
                            editBlockIrregZ.Text = blockObject(Block_id).poly.irreg.vert(id).z
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a rack placeholder on DesignSurface1: a brown filled rectangle with an outline one
    ''' fifth of line_width. Its Type is "GRID".
    ''' </summary>
    Public Sub drawRack(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double)
        Dim dummytile2 As New RectangleGraphic(x, y, len, wid)
        dummytile2.Fill = True
        dummytile2.FillColor = Color.Brown
        dummytile2.LineWidth = line_width / 5
        dummytile2.LineColor = Color.Brown
        ' dummyrack1 holds only the newest rectangle. Rectangles added by earlier calls stay in
        ' drawingObjects, because nothing here removes them.
        dummyrack1 = dummytile2
        dummyrack1.Type = "GRID"
        ' dummyrack2 is cleared so only dummyrack1 refers to a current rack placeholder.
        dummyrack2 = Nothing
        DesignSurface1.drawingObjects.Add(dummyrack1)
        ' Invalidate queues a repaint so the new rectangle shows up.
        DesignSurface1.Invalidate()
    End Sub
    ''' <summary>
    ''' The same brown placeholder as drawRack, but kept in dummysupcool1, with dummysupcool2
    ''' cleared.
    ''' </summary>
    Public Sub drawsupcool(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double)
        Dim dummytile2 As New RectangleGraphic(x, y, len, wid)
        dummytile2.Fill = True
        dummytile2.FillColor = Color.Brown
        dummytile2.LineWidth = line_width / 5
        dummytile2.LineColor = Color.Brown
        dummysupcool1 = dummytile2
        dummysupcool1.Type = "GRID"
        dummysupcool2 = Nothing
        DesignSurface1.drawingObjects.Add(dummysupcool1)
        DesignSurface1.Invalidate()
    End Sub
    ''' <summary>
    ''' This overload takes an extra integer and draws on DesignSurface2 instead of DesignSurface1.
    ''' The rest of the steps are the same.
    ''' </summary>
    Public Sub drawsupcool(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal id As Integer)
        Dim dummytile2 As New RectangleGraphic(x, y, len, wid)
        dummytile2.Fill = True
        dummytile2.FillColor = Color.Brown
        dummytile2.LineWidth = line_width / 5
        dummytile2.LineColor = Color.Brown
        dummysupcool1 = dummytile2
        dummysupcool1.Type = "GRID"
        dummysupcool2 = Nothing
        DesignSurface2.drawingObjects.Add(dummysupcool1)
        DesignSurface2.Invalidate()
    End Sub

    ''' <summary>
    ''' The DesignSurface2 rack overload; unlike the four-argument drawRack, its outline is black.
    ''' </summary>
    Public Sub drawRack(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal id As Integer)
        Dim dummytile2 As New RectangleGraphic(x, y, len, wid)
        dummytile2.Fill = True
        dummytile2.FillColor = Color.Brown
        dummytile2.LineWidth = line_width / 5
        dummytile2.LineColor = Color.Black
        dummyrack1 = dummytile2
        dummyrack1.Type = "GRID"
        dummyrack2 = Nothing
        DesignSurface2.drawingObjects.Add(dummyrack1)
        DesignSurface2.Invalidate()

    End Sub

    ''' <summary>
    ''' Tile placeholder on DesignSurface1, kept in dummytile1.
    ''' </summary>
    Public Sub drawtile(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double)
        Dim dummytile2 As New RectangleGraphic(x, y, len, wid)
        dummytile2.Fill = True
        dummytile2.FillColor = Color.Brown
        dummytile2.LineWidth = line_width / 5
        dummytile2.LineColor = Color.Brown
        dummytile1 = dummytile2
        dummytile1.Type = "GRID"
        ' The local variable dummytile2 hides the form field of the same name, so Me is needed to
        ' clear the field and not the new rectangle.
        Me.dummytile2 = Nothing
        DesignSurface1.drawingObjects.Add(dummytile1)
        DesignSurface1.Invalidate()
    End Sub
    ''' <summary>
    ''' Same as drawtile except for the light blue outline, which tells these tiles apart from the
    ''' brown ones.
    ''' </summary>
    Public Sub drawtileForAdp(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double)
        Dim dummytile2 As New RectangleGraphic(x, y, len, wid)
        dummytile2.Fill = True
        dummytile2.FillColor = Color.Brown
        dummytile2.LineWidth = line_width / 5
        dummytile2.LineColor = Color.LightBlue
        dummytile1 = dummytile2
        dummytile1.Type = "GRID"
        Me.dummytile2 = Nothing
        DesignSurface1.drawingObjects.Add(dummytile1)
        DesignSurface1.Invalidate()
    End Sub
    ''' <summary>
    ''' Copies the curve settings and point arrays from CracSpeciModule into
    ''' crackObject(Crac_id).pCurve, replacing the arrays that were there. Crac_id must index an
    ''' existing entry.
    ''' </summary>
    Public Sub changePerformdata()

        crackObject(Crac_id).pCurve.num = CracSpeciModule.num
        crackObject(Crac_id).pCurve.method = CracSpeciModule.method
        crackObject(Crac_id).pCurve.flowRate = CracSpeciModule.flowRate
        crackObject(Crac_id).pCurve.flowRateUnit = CracSpeciModule.flowRateUnit
        crackObject(Crac_id).pCurve.tstat = CracSpeciModule.tstat
        crackObject(Crac_id).pCurve.tstatu = CracSpeciModule.tstatu
        crackObject(Crac_id).pCurve.retu = CracSpeciModule.retu
        crackObject(Crac_id).pCurve.tempu = CracSpeciModule.tempu
        crackObject(Crac_id).pCurve.dropu = CracSpeciModule.dropu
        crackObject(Crac_id).pCurve.heatu = CracSpeciModule.heatu

        ' ReDim without Preserve makes fresh arrays with upper bound num, so num + 1
        ' default-valued slots. For example, num = 4 gives indices 0 to 4, and the loop fills 0 to
        ' 3.
        ReDim crackObject(Crac_id).pCurve.data1(CracSpeciModule.num)
        ReDim crackObject(Crac_id).pCurve.data2(CracSpeciModule.num)
        ReDim crackObject(Crac_id).pCurve.data3(CracSpeciModule.num)
        ReDim crackObject(Crac_id).pCurve.data4(CracSpeciModule.num)
        ReDim crackObject(Crac_id).pCurve.data5(CracSpeciModule.num)
        ReDim crackObject(Crac_id).pCurve.atu(CracSpeciModule.num)
        ReDim crackObject(Crac_id).pCurve.hru(CracSpeciModule.num)
        ReDim crackObject(Crac_id).pCurve.stu(CracSpeciModule.num)
        ReDim crackObject(Crac_id).pCurve.tdu(CracSpeciModule.num)
        Dim i As Integer
        ' Copies the points one by one, so pCurve gets its own arrays and does not share
        ' CracSpeciModule's.
        For i = 0 To CracSpeciModule.num - 1

            crackObject(Crac_id).pCurve.data1(i) = CracSpeciModule.data1(i)
            crackObject(Crac_id).pCurve.data2(i) = CracSpeciModule.data2(i)
            crackObject(Crac_id).pCurve.data3(i) = CracSpeciModule.data3(i)
            crackObject(Crac_id).pCurve.data4(i) = CracSpeciModule.data4(i)
            crackObject(Crac_id).pCurve.data5(i) = CracSpeciModule.data5(i)
            crackObject(Crac_id).pCurve.atu(i) = CracSpeciModule.atu(i)
            ' Only the unit array chosen by method (0: hru, 1: stu, 2: tdu) is copied. The other
            ' two keep the default values from the ReDim above.
            If crackObject(Crac_id).pCurve.method = 0 Then
                crackObject(Crac_id).pCurve.hru(i) = CracSpeciModule.hru(i)
            End If
            If crackObject(Crac_id).pCurve.method = 1 Then
                crackObject(Crac_id).pCurve.stu(i) = CracSpeciModule.stu(i)
            End If
            If crackObject(Crac_id).pCurve.method = 2 Then
                crackObject(Crac_id).pCurve.tdu(i) = CracSpeciModule.tdu(i)
            End If

        Next
        ' ccSpec is set to 2 after every copy, even when num is zero and no points were copied.
        crackObject(Crac_id).ccSpec = 2
    End Sub

#End Region

#Region "Block functions"
    ' Tab 5. Block
#End Region

End Class
