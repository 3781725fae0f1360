' Fills the minimum and maximum boxes of the post-processing panel from rack and cooling-unit
' results, and handles mouse movement over the floor-plan surface DesignSurface2. Both
' CheckedChanged handlers act only while plot_mode is True: they convert each stored value to the
' chosen display unit, sort it, and take the smallest nonzero and the largest entry. The
' mouse-move handler draws a translucent rectangle while a window-zoom drag is under way and
' reports the cursor position in room units with its column and row. It also scrolls the surface
' during a pan drag. The zoom and pan fields hold the anchor values these drags are measured from.
Imports PriroLio.GraphicsSurface
Imports System.Math
Imports PriroLio.GraphicObjects
Imports PriroLio.ZedGraph
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.CompilerServices

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "variable for zoom"

    ''' <summary>
    ''' Holds the zoom rectangle currently on the surface, so that each mouse move can delete the
    ''' old preview before it adds a new one.
    ''' </summary>
    Dim zoomRect As GraphicObjects.GraphicObject
    ''' <summary>
    ''' Anchor corner of the zoom drag, in the same unzoomed, unscrolled surface coordinates that
    ''' the mouse-move handler computes for the opposite corner.
    ''' </summary>
    Dim zoom_on_x As Integer
    Dim zoom_on_z As Integer
#End Region

#Region "Variables for pan"

    ''' <summary>
    ''' Baseline for panning: scr_x1/scr_y1 give the scroll offset and mouse_x1/mouse_y1 give the
    ''' screen cursor position that the drag distance is measured from.
    ''' </summary>
    Dim scr_x1 As Integer
    Dim scr_y1 As Integer
    Dim mouse_x1 As Integer
    Dim mouse_y1 As Integer

#End Region

#Region "Input Form"

#Region "this part for group box rack location"
    ''' <summary>
    ''' Works out the range of five rack quantities over every flagged rack, all five on each call,
    ''' and then shows only the pair that postEntityRack selects.
    ''' </summary>
    Private Sub rackLoc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rackLoc.CheckedChanged

        If (plot_mode = True) Then
            minRack.Enabled = True
            maxRack.Enabled = True
            ' Sentinel starting values: if no rack is flagged, or a quantity is zero everywhere,
            ' the boxes show 10000 for the minimum and -10000 for the maximum.
            Dim rackinletmimTemp As Double = 10000, rackinletMaxtemp As Double = -10000
            Dim rackoutletmimTemp As Double = 10000, rackoutletMaxtemp As Double = -10000
            Dim rackaveragemimTemp As Double = 10000, rackaveragMaxtemp As Double = -10000
            Dim rackexittempmimTemp As Double = 10000, rackexittempMaxtemp As Double = -10000
            Dim rackheatfluxmimTemp As Double = 10000, rackheatfluxMaxtemp As Double = -10000
            Dim lolc() As Double
            Dim minlocal As Double, maxlocal As Double

            For i As Integer = 0 To rack_count - 1
                If rackObject(i).flag = True Then
                    ' The array gets num+1 slots but only 0..num-1 are filled, so slot num stays 0
                    ' as padding.
                    ReDim lolc(rackObject(i).num)
                    For j As Integer = 0 To rackObject(i).num - 1
                        lolc(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).min_itemp(j), 0), tmUnit)
                    Next
                    ' After sorting, zeros come first and the loop below takes the first nonzero
                    ' entry as the minimum. Example: num=3 with values 22.5, 0, 24.1 gives
                    ' {0,0,22.5,24.1}, so the minimum is 22.5 and the maximum, read from slot num,
                    ' is 24.1.
                    Array.Sort(lolc)

                    minlocal = rackinletmimTemp
                    For j As Integer = 0 To rackObject(i).num

                        If lolc(j) <> 0 Then
                            minlocal = lolc(j)
                            Exit For
                        End If
                    Next
                    maxlocal = lolc(rackObject(i).num)
                    If minlocal < rackinletmimTemp Then
                        rackinletmimTemp = minlocal
                    End If
                    If maxlocal > rackinletMaxtemp Then
                        rackinletMaxtemp = maxlocal
                    End If

                End If

            Next

            For i As Integer = 0 To rack_count - 1
                If rackObject(i).flag = True Then
                    ReDim lolc(rackObject(i).num)
                    For j As Integer = 0 To rackObject(i).num - 1
                        lolc(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).max_itemp(j), 0), tmUnit)
                    Next
                    Array.Sort(lolc)

                    minlocal = rackoutletmimTemp
                    For j As Integer = 0 To rackObject(i).num
                        If lolc(j) <> 0 Then
                            minlocal = lolc(j)
                            Exit For
                        End If
                    Next
                    maxlocal = lolc(rackObject(i).num)
                    If minlocal < rackoutletmimTemp Then
                        rackoutletmimTemp = minlocal
                    End If
                    If maxlocal > rackoutletMaxtemp Then
                        rackoutletMaxtemp = maxlocal
                    End If

                End If

            Next

            For i As Integer = 0 To rack_count - 1
                If rackObject(i).flag = True Then
                    ReDim lolc(rackObject(i).num)
                    For j As Integer = 0 To rackObject(i).num - 1
                        lolc(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).ave_itemp(j), 0), tmUnit)
                    Next
                    Array.Sort(lolc)

                    minlocal = rackaveragemimTemp
                    For j As Integer = 0 To rackObject(i).num
                        If lolc(j) <> 0 Then
                            minlocal = lolc(j)
                            Exit For
                        End If
                    Next
                    maxlocal = lolc(rackObject(i).num)
                    If minlocal < rackaveragemimTemp Then
                        rackaveragemimTemp = minlocal
                    End If
                    If maxlocal > rackaveragMaxtemp Then
                        rackaveragMaxtemp = maxlocal
                    End If

                End If

            Next

            For i As Integer = 0 To rack_count - 1
                If rackObject(i).flag = True Then
                    ReDim lolc(rackObject(i).num)
                    For j As Integer = 0 To rackObject(i).num - 1
                        lolc(j) = returntempusingUnitAbsolute(returntokelvinAbsolute(rackObject(i).outlet_temp(j), 0), tmUnit)
                    Next
                    Array.Sort(lolc)

                    minlocal = rackexittempmimTemp
                    For j As Integer = 0 To rackObject(i).num
                        If lolc(j) <> 0 Then
                            minlocal = lolc(j)
                            Exit For
                        End If
                    Next
                    maxlocal = lolc(rackObject(i).num)
                    If minlocal < rackexittempmimTemp Then
                        rackexittempmimTemp = minlocal
                    End If
                    If maxlocal > rackexittempMaxtemp Then
                        rackexittempMaxtemp = maxlocal
                    End If

                End If

            Next

            ' Heat flux is handled like the temperatures, except that each value is multiplied by
            ' 1000 and converted with returnCCapUsingUnit for pwUnit instead of going through the
            ' kelvin conversion.
            For i As Integer = 0 To rack_count - 1
                If rackObject(i).flag = True Then
                    ReDim lolc(rackObject(i).num)
                    For j As Integer = 0 To rackObject(i).num - 1
                        lolc(j) = returnCCapUsingUnit(rackObject(i).heat_flux(j) * 1000, pwUnit)
                    Next
                    Array.Sort(lolc)

                    minlocal = rackheatfluxmimTemp
                    For j As Integer = 0 To rackObject(i).num
                        If lolc(j) <> 0 Then
                            minlocal = lolc(j)
                            Exit For
                        End If
                    Next
                    maxlocal = lolc(rackObject(i).num)
                    If minlocal < rackheatfluxmimTemp Then
                        rackheatfluxmimTemp = minlocal
                    End If
                    If maxlocal > rackheatfluxMaxtemp Then
                        rackheatfluxMaxtemp = maxlocal
                    End If

                End If

            Next

            ' The temperature unit label is set first, and case 4 then replaces it with the power
            ' unit.
            disRackTempUnit(tmUnit)

            ' Index 0 = min_itemp, 1 = max_itemp, 2 = ave_itemp, 3 = outlet_temp, 4 = heat_flux.
            ' Math.Round keeps two decimals before the value is turned into text.
            Select Case postEntityRack.SelectedIndex

                Case 0
                    minRack.Text = Math.Round(rackinletmimTemp, 2)
                    maxRack.Text = Math.Round(rackinletMaxtemp, 2)


                Case 1
                    minRack.Text = Math.Round(rackoutletmimTemp, 2)
                    maxRack.Text = Math.Round(rackoutletMaxtemp, 2)

                Case 2
                    minRack.Text = Math.Round(rackaveragemimTemp, 2)
                    maxRack.Text = Math.Round(rackaveragMaxtemp, 2)

                Case 3
                    minRack.Text = Math.Round(rackexittempmimTemp, 2)
                    maxRack.Text = Math.Round(rackexittempMaxtemp, 2)
                Case 4
                    disRackPowerUnit(pwUnit)
                    minRack.Text = Math.Round(rackheatfluxmimTemp, 2)
                    maxRack.Text = Math.Round(rackheatfluxMaxtemp, 2)


            End Select
        End If


    End Sub
#End Region

    ''' <summary>
    ''' Finds the range of return temperature, supply temperature and heat rejection across the
    ''' flagged cooling units (crackObject) and shows the pair that postEntityCrac selects.
    ''' </summary>
    Private Sub cracGlob1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cracGlob1.CheckedChanged
        Dim rttemp(), sptemp(), heatrejec(), minlocal, maxlocal As Double

        If (plot_mode = True) Then
            minCrac.Enabled = False
            maxCrac.Enabled = False
            ' Each array has crack_count+1 slots. Unflagged units and the extra last slot stay 0,
            ' and zeros are skipped when the minimum is chosen.
            ReDim rttemp(crack_count), sptemp(crack_count), heatrejec(crack_count)
            Dim cracmimrtTemp As Double
            Dim cracmaxrtTemp As Double
            Dim cracmaxsptTemp As Double
            Dim cracmimsptTemp As Double
            Dim cracmaxheatTemp As Double
            Dim cracmimheatTemp As Double

            For i As Integer = 0 To crack_count - 1
                If crackObject(i).flag = True Then
                    rttemp(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).rtTemp, 0), tmUnit)
                    sptemp(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(i).spTemp, 0), tmUnit)
                    ' When ccSpec is 0, the entered heatRejec is converted to watts using its own
                    ' unit. Otherwise heat rejection is mass_rate * cp * (rtTemp - spTemp in
                    ' kelvin). Example: mass_rate 2, cp 1005 and a 15 K difference give 30150
                    ' before the cpUnit conversion.
                    If crackObject(i).ccSpec = 0 Then
                        heatrejec(i) = returnCCapUsingUnit(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit), cpUnit)
                    Else
                        heatrejec(i) = returnCCapUsingUnit(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)), cpUnit)
                    End If

                End If
            Next
            ' The three arrays are sorted separately, so slot i no longer matches the same unit
            ' across them, which is fine because only extremes are read.
            Array.Sort(rttemp)
            Array.Sort(sptemp)
            Array.Sort(heatrejec)


            ' The first nonzero entry after sorting is the minimum. If every entry is zero, the
            ' minimum keeps its default of 0.
            For i As Integer = 0 To crack_count
                If rttemp(i) <> 0 Then
                    cracmimrtTemp = rttemp(i)
                    Exit For
                End If

            Next
            cracmaxrtTemp = rttemp(crack_count)
            ' With a single unit, the minimum is forced to equal the maximum, which is the last
            ' slot.
            If crack_count = 1 Then
                cracmimrtTemp = cracmaxrtTemp
            End If



            For i As Integer = 0 To crack_count
                If sptemp(i) <> 0 Then
                    cracmimsptTemp = sptemp(i)
                    Exit For
                End If
            Next
            cracmaxsptTemp = sptemp(crack_count)

            If crack_count = 1 Then
                cracmimsptTemp = cracmaxsptTemp
            End If


            For i As Integer = 0 To crack_count
                If heatrejec(i) <> 0 Then
                    cracmimheatTemp = heatrejec(i)
                    Exit For
                End If
            Next
            cracmaxheatTemp = heatrejec(crack_count)
            If crack_count = 1 Then
                cracmimheatTemp = cracmaxheatTemp
            End If


            Select Case postEntityCrac.SelectedIndex

                Case 0
                    disCRACTempunit(tmUnit)
                    minCrac.Text = Math.Round(cracmimrtTemp, 2)
                    maxCrac.Text = Math.Round(cracmaxrtTemp, 2)

                Case 1
                    disCRACTempunit(tmUnit)
                    minCrac.Text = Math.Round(cracmimsptTemp, 2)
                    maxCrac.Text = Math.Round(cracmaxsptTemp, 2)

                Case 2
                    disCRACCCapunit(cpUnit)
                    minCrac.Text = Math.Round(cracmimheatTemp, 2)
                    maxCrac.Text = Math.Round(cracmaxheatTemp, 2)
            End Select
        End If
    End Sub
#End Region

    Private Sub DesignSurface2_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DesignSurface2.HandleCreated


    End Sub

#Region "mouse_move_event"
    ''' <summary>
    ''' Runs on every mouse move over the floor plan. It previews the zoom rectangle, updates the
    ''' coordinate readout, and scrolls while panning, in that order.
    ''' </summary>
    Private Sub designsurface2_mousemove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DesignSurface2.MouseMove

        Dim xCurrent As Double
        Dim zCurrent As Double
        Dim roomLength As Double
        Dim roomWidth As Double
        Dim xCo As String
        Dim yCo As String
        Dim zoomObject As GraphicObjects.GraphicObject

        ' Dragging with the left or middle button clears the selection, so a zoom or pan drag does
        ' not also act on a selected object.
        If Control.MouseButtons = MouseButtons.Left Or Control.MouseButtons = MouseButtons.Middle Then
            DesignSurface2.SelectedObject = Nothing
        End If

        If (windowZoom = True And Control.MouseButtons = MouseButtons.Left) Then
            'Draw a rectangle to zoom in
            Dim zoom_off_x As Integer
            Dim zoom_off_z As Integer
            ' Screen cursor to surface coordinates: client point minus AutoScrollPosition (zero or
            ' negative when scrolled), divided by Zoom. Example: client X 250, scroll -150, Zoom 2
            ' gives (250+150)/2 = 200.
            zoom_off_x = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface2.AutoScrollPosition.X) / DesignSurface2.Zoom
            zoom_off_z = (DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface2.AutoScrollPosition.Y) / DesignSurface2.Zoom

            Dim rect As New GraphicObjects.RectangleGraphic(zoom_on_x, zoom_on_z, zoom_off_x - zoom_on_x, zoom_off_z - zoom_on_z)
            ' A rectangle is drawn only when the cursor is to the right of and below the anchor.
            ' Dragging up or left leaves the last preview in place.
            If (rect.Width() > 0 And rect.Height() > 0) Then
                rect.LineColor = Color.FromArgb(128, Color.DarkGray.R, Color.DarkGray.G, Color.DarkGray.B)
                rect.FillColor = Color.FromArgb(128, Color.DarkGray.R, Color.DarkGray.G, Color.DarkGray.B)
                rect.Fill = True
                rect.LineWidth = line_width / 5
                zoomObject = rect
                ' Only one preview is ever on the surface: the earlier one is deleted before the
                ' new one is tagged "ZOOM" and added.
                If zoomRect IsNot Nothing Then
                    DesignSurface2.DeleteObject(zoomRect)
                    zoomRect = Nothing
                End If
                zoomObject.Type = "ZOOM"
                zoomRect = zoomObject
                DesignSurface2.drawingObjects.Add(zoomObject)
                DesignSurface2.Invalidate()
            End If
        End If

        ' Surface coordinate minus the room origin, divided by convertGraphLength, rounded to 0.1.
        ' Example: surface X 200, Origin_x 50, convertGraphLength 10 gives x = 15.
        xCurrent = Math.Round((((DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).X - DesignSurface2.AutoScrollPosition.X) / DesignSurface2.Zoom - Origin_x) / convertGraphLength), 1)
        zCurrent = Math.Round((((DesignSurface2.PointToClient(New Point(MousePosition.X, MousePosition.Y)).Y - DesignSurface2.AutoScrollPosition.Y) / DesignSurface2.Zoom - Origin_y) / convertGraphLength), 1)

        roomLength = roomGraphicobject.Width / convertGraphLength
        roomWidth = roomGraphicobject.Height / convertGraphLength
        ' Rounding happens before the unit conversion, so the shown value can have more than one
        ' decimal.
        xCurrent = returnUsingUnit(xCurrent, editroomlenUnit.SelectedIndex)
        zCurrent = returnUsingUnit(zCurrent, editroomWidUnit.SelectedIndex)
        roomLength = returnUsingUnit(roomLength, editroomlenUnit.SelectedIndex)
        roomWidth = returnUsingUnit(roomWidth, editroomWidUnit.SelectedIndex)
        ' The readout is shown only while the cursor lies inside the room, 0..length by 0..width
        ' in the selected units. Elsewhere it is cleared.
        If xCurrent >= 0 And zCurrent >= 0 And xCurrent <= roomLength And zCurrent <= roomWidth Then
            showtext.ForeColor = Color.Blue
            ' Turns the selected unit name into its short label. An item not listed leaves xCo or
            ' yCo as Nothing, which concatenates as an empty string.
            Select Case editroomlenUnit.SelectedItem
                Case Is = "feet"
                    xCo = "ft"
                Case Is = "inch"
                    xCo = "in"
                Case Is = "cm"
                    xCo = "cm"
                Case Is = "mm"
                    xCo = "mm"
                Case Is = "m"
                    xCo = "m"
            End Select
            Select Case editroomWidUnit.SelectedItem
                Case Is = "feet"
                    yCo = "ft"
                Case Is = "inch"
                    yCo = "in"
                Case Is = "cm"
                    yCo = "cm"
                Case Is = "mm"
                    yCo = "mm"
                Case Is = "m"
                    yCo = "m"
            End Select

            ' Column and row lookups get the position converted back to feet, so they work the
            ' same whatever display units are chosen.
            showtext.Text = "x=" + xCurrent.ToString + " " + xCo + "," + "z=" + zCurrent.ToString + " " + yCo + "(Col " + findtheColumn(returnToFeet(xCurrent, editroomlenUnit.SelectedItem), returnToFeet(zCurrent, editroomWidUnit.SelectedItem)) + "," + "Row " + findtheRow(returnToFeet(xCurrent, editroomlenUnit.SelectedItem), returnToFeet(zCurrent, editroomWidUnit.SelectedItem)) + ")"
        Else
            showtext.Text = ""
        End If

        '-----------For pan------
        If (windowZoom = False And pan = True And Control.MouseButtons = MouseButtons.Left) Then

            ' Panning scrolls only when zoomed in. At zoom 1 or below the view is snapped back to
            ' the top-left corner.
            If DesignSurface2.Zoom > 1 Then
                Dim scrollPos1 As Point

                ' New offset = baseline offset minus cursor travel, so the content follows the
                ' cursor. Example: baseline -100 (Abs 100) and a 30-pixel move right give an
                ' offset of 70.
                scrollPos1.X = Math.Abs(scr_x1) - (MousePosition.X - mouse_x1)
                scrollPos1.Y = Math.Abs(scr_y1) - (MousePosition.Y - mouse_y1)

                DesignSurface2.AutoScrollPosition = scrollPos1

                DesignSurface2.Invalidate()
            Else
                ' Set the position to 
                ' zero when the zoom level is at minimum.
                DesignSurface2.AutoScrollPosition = New Point(0, 0)
            End If

        End If


        ' The readout and its panel are made visible on every move, even when the text was just
        ' cleared.
        showtext.Visible = True
        Panel2.Visible = True


    End Sub
#End Region

End Class
