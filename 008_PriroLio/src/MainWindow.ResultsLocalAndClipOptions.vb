' Event handlers that fill the minimum and maximum boxes for the tile, cooling-unit and rack
' results once a plot exists, plus the buttons that redraw the room and run the checked tile or
' rack plot. Each range handler copies one quantity for a flagged object into a scratch array that
' is one slot longer than the data and leaves the spare slot at zero. It then sorts the array,
' takes the first nonzero element as the low value and the last element as the high value, and
' folds these into running extremes seeded with 10000 and -10000. Values are converted to the
' display unit in frUnit, tmUnit, cpUnit or pwUnit before sorting, so the numbers match the unit
' label written by the matching dis...Unit call. The selected index of postEntityTile,
' postEntityCrac or postEntityRack picks which computed pair reaches the text boxes.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Imaging
Imports System.Drawing.Graphics
Imports Welvoro.RSFLib
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Both flags are set to False at the end of disTile_Click and disRack_Click, after the tile or
    ''' rack plot calls.
    ''' </summary>
    Private xdv_plot As Boolean
    Private xdo_plot As Boolean
    ''' <summary>
    ''' This is a class field, so the cracLoc and cracClip handlers share one value when they
    ''' compute capacity for units whose ccSpec is not 0.
    ''' </summary>
    Dim cp As Double ' used to calculate c point heat capacity

#Region "Tile Option Change event"

    ''' <summary>
    ''' Does nothing unless plot_mode is set. Otherwise it enables the tile range boxes and scans
    ''' every flagged tile. It writes the boxes only when postEntityTile index 0 is chosen; any
    ''' other index leaves their text as it was.
    ''' </summary>
    Private Sub tileLoc_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tileLoc.CheckedChanged
        If plot_mode Then
            mintile.Enabled = True
            maxTile.Enabled = True
            Dim j, i As Integer
            Dim mintileflow, maxtileflow, tilemin, Tilemax, holder(), _templocresult As Double
            ' Seeds the running extremes so that any real value replaces them. With no flagged
            ' tile, the boxes show 10000 and -10000.
            mintileflow = 10000
            maxtileflow = -10000
            For j = 0 To tile_count - 1 ' TO determine no of locations
                If tileobject(j).flag Then
                    ' ReDim with num as the upper bound gives num+1 slots. Slot num is never
                    ' filled and stays 0, so the sorted array always holds at least one zero.
                    ReDim holder(tileobject(j).num)
                    For i = 0 To tileobject(j).num - 1

                        ' Flow goes to SI with returnFlowtoSi, then to the display unit frUnit, so
                        ' every tile is compared on one scale.
                        holder(i) = returnFlowUsingUnit(returnFlowtoSi(tileobject(j).flowdata(i), 0), frUnit)
                    Next

                    ' An ascending sort puts negatives first, then zeros, then positives.
                    ' Converted flows 0.5, -0.2 and 0 plus the spare slot sort to -0.2, 0, 0, 0.5.
                    Array.Sort(holder)

                    ' Takes the first nonzero element, which is the smallest nonzero flow; in the
                    ' example above that is -0.2. If every slot is zero, nothing is assigned in
                    ' this pass.
                    For i = 0 To tileobject(j).num
                        If Not holder(i) = 0 Then
                            _templocresult = holder(i)
                            Exit For
                        End If
                    Next
                    ' The sorted array and the data count go to largestTileFlow, and its result
                    ' feeds the running maximum.
                    tilemin = largestTileFlow(holder, tileobject(j).num)
                    If _templocresult < mintileflow Then mintileflow = _templocresult
                    If tilemin > maxtileflow Then maxtileflow = tilemin
                End If
            Next
            ' Only index 0 has a case. It sets the unit label to frUnit before writing the two
            ' rounded values.
            Select Case postEntityTile.SelectedIndex
                Case 0
                    disTileFlowunit(frUnit)
                    mintile.Text = Math.Round(mintileflow, 2)
                    maxTile.Text = Math.Round(maxtileflow, 2)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Repeats the range computation of tileLoc_CheckedChanged for the clip option, so a change to
    ''' the range logic has to be made in both handlers.
    ''' </summary>
    Private Sub tileClip_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tileClip.CheckedChanged
        If plot_mode Then
            mintile.Enabled = True
            maxTile.Enabled = True
            Dim j, i As Integer
            Dim mintileflow, maxtileflow, tilemin, Tilemax, holder(), _templocresult As Double
            mintileflow = 10000
            maxtileflow = -10000
            For j = 0 To tile_count - 1 ' TO determine no of locations
                If tileobject(j).flag Then
                    ' Same num+1 sizing as in the local handler. The trailing zero slot is why the
                    ' search below skips zeros rather than reading slot 0.
                    ReDim holder(tileobject(j).num)
                    For i = 0 To tileobject(j).num - 1

                        holder(i) = returnFlowUsingUnit(returnFlowtoSi(tileobject(j).flowdata(i), 0), frUnit)
                    Next

                    Array.Sort(holder)

                    ' Smallest nonzero converted flow of this tile. For converted flows 2, 0 and
                    ' 3, the sorted array 0, 0, 2, 3 gives 2.
                    For i = 0 To tileobject(j).num
                        If Not holder(i) = 0 Then
                            _templocresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemin = largestTileFlow(holder, tileobject(j).num)
                    If _templocresult < mintileflow Then mintileflow = _templocresult
                    If tilemin > maxtileflow Then maxtileflow = tilemin
                End If
            Next
            Select Case postEntityTile.SelectedIndex
                Case 0
                    ' The unit label is refreshed before the text, so both reflect the current
                    ' frUnit.
                    disTileFlowunit(frUnit)
                    mintile.Text = Math.Round(mintileflow, 2)
                    maxTile.Text = Math.Round(maxtileflow, 2)
            End Select
        End If
    End Sub

#End Region

#Region "Display Tile Click"

    ''' <summary>
    ''' Redraws the room with tiles made visible, then runs the plot routine for each tile option
    ''' that is checked, then colorLabel.
    ''' </summary>
    Private Sub disTile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles disTile.Click
        delRec()
        Dim present_ent As Integer
        ' Entity code 3 is what this handler passes to roomUpdate_new for tiles; disRack_Click
        ' passes 2 for racks.
        present_ent = 3
        ' Setting show1Tile to 1 turns on the tile flag passed to roomUpdate_new. The other show
        ' flags keep whatever values they already have.
        show1Tile = 1
        Call roomUpdate_new(present_ent, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)

        ' The three checks are independent Ifs, so each checked option runs its own plot routine
        ' in turn: global, then local, then clip.
        If tileGlob.Checked = True Then
            plottileglobdata()
        End If


        If tileLoc.Checked = True Then
            plottilelocdata()

        End If

        If tileClip.Checked = True Then
            plottileclipdata()
        End If
        ' colorLabel is called only after the plot routines have run.
        colorLabel()

        ' Both flags are cleared after every tile display, whichever options were plotted.
        xdv_plot = False
        xdo_plot = False


    End Sub

#End Region

#Region "Display Rack Click"

    ''' <summary>
    ''' Rack counterpart of disTile_Click. It sets the range unit labels to F, redraws with racks
    ''' shown, and runs the checked rack plot routines.
    ''' </summary>
    Private Sub disRack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles disRack.Click
        delRec()
        ' The unit labels get the fixed text F here. A later range handler can overwrite them
        ' through disRackTempUnit or disRackPowerUnit.
        minRackUnit.Text = "F"
        maxRackUnit.Text = "F"
        Dim present_ent As Integer
        ' Entity code 2 is passed to roomUpdate_new together with show1Rack set to 1.
        present_ent = 2
        show1Rack = 1
        Call roomUpdate_new(present_ent, show1CRAC, show1Rack, show1Tile, show1Baffle, show1Block, show1Cable, Show1Grill, show1XDV, show1XDO, show1DIFF, show1Duct)

        ' As for tiles, each checked option runs its own plot routine in order: global, local,
        ' clip.
        If rackGlob.Checked = True Then
            plotrackglobdata()
        End If

        If rackLoc.Checked = True Then
            plotracklocdata()

        End If

        If rackClip.Checked = True Then
            plotrackclipdata()
        End If

        ' colorLabel follows the plot calls, and the XDV and XDO flags are then cleared.
        colorLabel()
        xdv_plot = False
        xdo_plot = False

    End Sub

#End Region

#Region "Crac option Change"

    ''' <summary>
    ''' Carries no Handles clause. It fills the cooling-unit boxes from raw rtTemp and spTemp
    ''' values, with no kelvin or display-unit conversion.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs)

        If plot_mode Then
            minCrac.Enabled = True
            maxCrac.Enabled = True
            Dim i As Integer
            Dim itemp(), _tempresult, cracsptem(), _tempsupplyresult As Double
            Dim mincracCpoint, maxcracCpoint, cracspsrt, maxcracsptem As Double
            ' crack_count+1 slots each. The last slot and the slot of any unflagged unit stay 0,
            ' and the nonzero search below skips them.
            ReDim itemp(crack_count)
            ReDim cracsptem(crack_count)

            For i = 0 To crack_count - 1
                If crackObject(i).flag Then
                    itemp(i) = crackObject(i).rtTemp
                    cracsptem(i) = crackObject(i).spTemp
                    If crackObject(i).ccSpec = 0 Then

                    Else

                    End If

                End If
            Next
            ' The two arrays are sorted separately, so the lowest return and the lowest supply
            ' temperature can come from different units.
            Array.Sort(itemp)
            Array.Sort(cracsptem)

            ' For a Double, Nothing compares equal to 0, so this loop finds the smallest nonzero
            ' return temperature.
            For i = 0 To crack_count

                If Not itemp(i) = Nothing Then
                    _tempresult = itemp(i)
                    Exit For
                End If

            Next
            ' After sorting, the last slot holds the largest return temperature. Case 0 shows it
            ' as the maximum, despite the variable's name.
            _tempsupplyresult = itemp(crack_count)

            For i = 0 To crack_count

                If Not cracsptem(i) = Nothing Then
                    cracspsrt = cracsptem(i)
                    Exit For
                End If

            Next
            ' Largest supply temperature, taken from the last sorted slot.
            maxcracsptem = cracsptem(crack_count)
            ' Index 0 shows the return-temperature range and index 1 the supply-temperature range.
            Select Case postEntityCrac.SelectedIndex
                Case 0
                    minCrac.Text = Math.Round(_tempresult, 2)
                    maxCrac.Text = Math.Round(_tempsupplyresult, 2)

                Case 1
                    minCrac.Text = Math.Round(cracspsrt, 2)
                    maxCrac.Text = Math.Round(maxcracsptem, 2)

                Case 2
                    minCrac.Text = Math.Round(mincracCpoint, 2)
                    maxCrac.Text = Math.Round(maxcracCpoint, 2)
            End Select


        End If
    End Sub

    ''' <summary>
    ''' Same steps as RadioButton1_CheckedChanged_1, except that the nonzero searches also require
    ''' crackObject(i).flag at the same index i that is read in the sorted array.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If plot_mode Then
            minCrac.Enabled = True
            maxCrac.Enabled = True
            Dim i As Integer
            Dim itemp(), _tempresult, cracsptem(), _tempsupplyresult As Double
            Dim mincracCpoint, maxcracCpoint, cracspsrt, maxcracsptem As Double
            ' Arrays of crack_count+1 slots, with unflagged and spare slots left at 0.
            ReDim itemp(crack_count)
            ReDim cracsptem(crack_count)

            For i = 0 To crack_count - 1
                If crackObject(i).flag Then
                    itemp(i) = crackObject(i).rtTemp
                    cracsptem(i) = crackObject(i).spTemp
                    If crackObject(i).ccSpec = 0 Then

                    Else

                    End If

                End If
            Next
            Array.Sort(itemp)
            Array.Sort(cracsptem)

            For i = 0 To crack_count

                ' The flag is read at the sorted position i, not at the position the value had
                ' before sorting.
                If crackObject(i).flag Then
                    If Not itemp(i) = Nothing Then
                        _tempresult = itemp(i)
                        Exit For
                    End If
                End If

            Next
            ' The largest sorted return temperature becomes the case 0 maximum.
            _tempsupplyresult = itemp(crack_count)

            For i = 0 To crack_count

                If crackObject(i).flag Then
                    If Not cracsptem(i) = Nothing Then
                        cracspsrt = cracsptem(i)
                        Exit For
                    End If
                End If

            Next
            maxcracsptem = cracsptem(crack_count)
            Select Case postEntityCrac.SelectedIndex
                Case 0
                    minCrac.Text = Math.Round(_tempresult, 2)
                    maxCrac.Text = Math.Round(_tempsupplyresult, 2)

                Case 1
                    minCrac.Text = Math.Round(cracspsrt, 2)
                    maxCrac.Text = Math.Round(maxcracsptem, 2)

                Case 2
                    minCrac.Text = Math.Round(mincracCpoint, 2)
                    maxCrac.Text = Math.Round(maxcracCpoint, 2)
            End Select


        End If
    End Sub

    ''' <summary>
    ''' Builds three ranges over flagged cooling units: return temperature, supply temperature and
    ''' cooling capacity, each in its display unit. It then shows the pair picked in postEntityCrac.
    ''' </summary>
    Private Sub cracLoc_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cracLoc.CheckedChanged

        If plot_mode Then
            minCrac.Enabled = True
            maxCrac.Enabled = True
            Dim i As Integer
            Dim itemp(), _tempresult, cracsptem(), _tempsupplyresult, maxCracPoint, cracspsrt, didt(), maxCracPointrst As Double
            Dim crackpoint As Double
            ' Three arrays of crack_count+1 slots. The spare slot and the slots of unflagged units
            ' stay 0 and are passed over as zeros after sorting.
            ReDim itemp(crack_count)
            ReDim cracsptem(crack_count)
            ReDim didt(crack_count)

            For i = 0 To crack_count - 1
                If crackObject(i).flag Then
                    ' Temperature goes to kelvin with returntokelvinAbsolute, then to tmUnit, so
                    ' every unit is compared on one scale.
                    itemp(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((crackObject(i).rtTemp), 0), tmUnit)
                    cracsptem(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((crackObject(i).spTemp), 0), tmUnit)
                    ' With ccSpec 0 the unit's heatRejec is converted with returntoWatt using its
                    ' own heatRejecUnit. Otherwise capacity is mass_rate * cp * (return - supply).
                    ' Both temperatures pass through returntokelvinAbsolute the same way, so they are
                    ' subtracted on one scale. For example, mass_rate 2, cp 1005 and a 15 degree
                    ' difference give 2 * 1005 * 15 = 30150 before the cpUnit conversion.
                    If crackObject(i).ccSpec = 0 Then
                        didt(i) = (returnCCapUsingUnit(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit), cpUnit))
                    Else
                        didt(i) = (returnCCapUsingUnit(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)), cpUnit))

                    End If

                End If
            Next
            ' Each array is sorted on its own, so the low and high of each quantity can belong to
            ' different units.
            Array.Sort(itemp)
            Array.Sort(cracsptem)
            Array.Sort(didt)

            ' The first nonzero element after sorting is the smallest nonzero return temperature.
            For i = 0 To crack_count

                If Not itemp(i) = Nothing Then
                    _tempresult = itemp(i)
                    Exit For
                End If

            Next
            ' The last slot after sorting holds the largest return temperature.
            maxCracPoint = itemp(crack_count)
            ' With one unit the array has two slots, that unit's value and the spare zero, and the
            ' minimum is set equal to the last slot. A single unit with capacity 30150 sorts to 0,
            ' 30150, so both capacity boxes show 30150.
            If crack_count = 1 Then
                _tempresult = maxCracPoint
            End If

            ' Same search for the smallest nonzero supply temperature.
            For i = 0 To crack_count

                If Not cracsptem(i) = Nothing Then
                    cracspsrt = cracsptem(i)
                    Exit For
                End If

            Next
            ' The largest supply temperature is the last sorted slot, and with one unit it also
            ' serves as the minimum.
            _tempsupplyresult = cracsptem(crack_count)
            If crack_count = 1 Then
                cracspsrt = _tempsupplyresult
            End If

            ' Smallest nonzero capacity, found the same way as the temperatures.
            For i = 0 To crack_count

                If Not didt(i) = Nothing Then
                    crackpoint = didt(i)
                    Exit For
                End If

            Next
            ' The largest capacity is the last sorted slot.
            maxCracPointrst = didt(crack_count)
            If crack_count = 1 Then
                crackpoint = maxCracPointrst
            End If

            ' Cases 0 and 1 label the boxes with tmUnit, and case 2 labels them with cpUnit before
            ' writing the capacity range.
            Select Case postEntityCrac.SelectedIndex
                Case 0
                    disCRACTempunit(tmUnit)
                    minCrac.Text = Math.Round(_tempresult, 2)
                    maxCrac.Text = Math.Round(maxCracPoint, 2)
                Case 1
                    disCRACTempunit(tmUnit)
                    minCrac.Text = Math.Round(cracspsrt, 2)
                    maxCrac.Text = Math.Round(_tempsupplyresult, 2)
                Case 2
                    disCRACCCapunit(cpUnit)
                    minCrac.Text = Math.Round(crackpoint, 2)
                    maxCrac.Text = Math.Round(maxCracPointrst, 2)
            End Select


        End If
    End Sub

    ''' <summary>
    ''' This matches cracLoc_CheckedChanged_1.
    ''' </summary>
    Private Sub cracClip_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cracClip.CheckedChanged


        ' Inside the plot_mode check, the steps are those of the cracLoc handler, including the
        ' single-unit rule that sets each minimum equal to its maximum.
        If plot_mode Then
            minCrac.Enabled = True
            maxCrac.Enabled = True
            Dim i As Integer
            Dim itemp(), _tempresult, cracsptem(), _tempsupplyresult, maxCracPoint, cracspsrt, didt(), maxCracPointrst As Double
            Dim crackpoint As Double
            ReDim itemp(crack_count)
            ReDim cracsptem(crack_count)
            ReDim didt(crack_count)

            For i = 0 To crack_count - 1
                If crackObject(i).flag Then
                    itemp(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((crackObject(i).rtTemp), 0), tmUnit)
                    cracsptem(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((crackObject(i).spTemp), 0), tmUnit)
                    ' Capacity comes from heatRejec converted with its own unit when ccSpec is 0.
                    ' Otherwise it comes from the mass-rate formula on kelvin temperatures, then
                    ' it is converted to cpUnit.
                    If crackObject(i).ccSpec = 0 Then
                        didt(i) = (returnCCapUsingUnit(returntoWatt(crackObject(i).heatRejec, crackObject(i).heatRejecUnit), cpUnit))
                    Else
                        didt(i) = (returnCCapUsingUnit(crackObject(i).mass_rate * cp * (returntokelvinAbsolute(crackObject(i).rtTemp, 0) - returntokelvinAbsolute(crackObject(i).spTemp, 0)), cpUnit))

                    End If

                End If
            Next
            Array.Sort(itemp)
            Array.Sort(cracsptem)
            Array.Sort(didt)

            For i = 0 To crack_count

                If Not itemp(i) = Nothing Then
                    _tempresult = itemp(i)
                    Exit For
                End If

            Next
            maxCracPoint = itemp(crack_count)
            ' With crack_count 1, the low return temperature becomes the last sorted slot.
            If crack_count = 1 Then
                _tempresult = maxCracPoint
            End If

            For i = 0 To crack_count

                If Not cracsptem(i) = Nothing Then
                    cracspsrt = cracsptem(i)
                    Exit For
                End If

            Next
            _tempsupplyresult = cracsptem(crack_count)
            If crack_count = 1 Then
                cracspsrt = _tempsupplyresult
            End If

            For i = 0 To crack_count

                If Not didt(i) = Nothing Then
                    crackpoint = didt(i)
                    Exit For
                End If

            Next
            maxCracPointrst = didt(crack_count)
            If crack_count = 1 Then
                crackpoint = maxCracPointrst
            End If

            ' The unit label is chosen per case before the text is written: temperature for
            ' indexes 0 and 1, capacity for index 2.
            Select Case postEntityCrac.SelectedIndex
                Case 0
                    disCRACTempunit(tmUnit)
                    minCrac.Text = Math.Round(_tempresult, 2)
                    maxCrac.Text = Math.Round(maxCracPoint, 2)
                Case 1
                    disCRACTempunit(tmUnit)
                    minCrac.Text = Math.Round(cracspsrt, 2)
                    maxCrac.Text = Math.Round(_tempsupplyresult, 2)
                Case 2
                    disCRACCCapunit(cpUnit)
                    minCrac.Text = Math.Round(crackpoint, 2)
                    maxCrac.Text = Math.Round(maxCracPointrst, 2)
            End Select
        End If
        ' This line sits outside the plot_mode check, so every clip toggle sets the room colour to
        ' white, even when no plot exists.
        objRoom.Roomcolor = Color.White
    End Sub


#End Region

#Region "Rack Options Change"

    ''' <summary>
    ''' Builds ranges over flagged racks for five quantities: minimum, maximum and average intake
    ''' temperature, outlet temperature, and heat flux. It then shows the pair picked in
    ''' postEntityRack. The boxes are disabled here, whereas rackClip enables them.
    ''' </summary>
    Private Sub rackGlob_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles rackGlob.CheckedChanged

        If plot_mode Then
            minRack.Enabled = False
            maxRack.Enabled = False
            Dim j, i As Integer
            Dim intakemintemrack, intakemaxtemrack, maxexhaustmintemrack As Double
            Dim maxexhaustmaxtemrack, interfaceMin, interfaceMax As Double
            Dim tilemax, _tempresult As Double
            Dim minrackPOW, maxrackPOW, holder() As Double
            Dim minExitTemp, maxExitTemp As Double
            ' Each quantity has its own pair of running extremes seeded with 10000 and -10000.
            ' Without any flagged rack, the boxes show these seeds.
            intakemintemrack = 10000
            intakemaxtemrack = -10000
            maxexhaustmintemrack = 10000
            maxexhaustmaxtemrack = -10000
            interfaceMin = 10000
            interfaceMax = -10000
            minExitTemp = 10000
            maxExitTemp = -10000
            minrackPOW = 10000
            maxrackPOW = -10000


            For j = 0 To rack_count - 1 ' TO determine no of locations
                If rackObject(j).flag Then
                    ' num+1 slots per rack; the last slot is never filled and stays 0.
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        ' Each intake minimum is taken to kelvin and then to tmUnit before
                        ' comparison.
                        holder(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((rackObject(j).min_itemp(i)), 0), tmUnit)
                    Next
                    Array.Sort(holder)
                    ' Starting at the running minimum means that a rack whose values are all zero
                    ' leaves the overall minimum unchanged.
                    _tempresult = intakemintemrack
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next

                    ' After sorting, slot num holds the rack's largest value, or the spare 0 if
                    ' every value is negative.
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < intakemintemrack Then intakemintemrack = _tempresult
                    If tilemax > intakemaxtemrack Then intakemaxtemrack = tilemax
                End If
            Next

            ' Same pass over max_itemp, feeding the second range.
            For j = 0 To rack_count - 1 ' TO determine no of locations
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        holder(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((rackObject(j).max_itemp(i)), 0), tmUnit)
                    Next
                    Array.Sort(holder)
                    _tempresult = maxexhaustmintemrack
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < maxexhaustmintemrack Then maxexhaustmintemrack = _tempresult
                    If tilemax > maxexhaustmaxtemrack Then maxexhaustmaxtemrack = tilemax
                End If
            Next

            ' Same pass over ave_itemp, feeding the third range.
            For j = 0 To rack_count - 1 ' TO determine no of locations
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        holder(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((rackObject(j).ave_itemp(i)), 0), tmUnit)
                    Next
                    Array.Sort(holder)
                    _tempresult = interfaceMin
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < interfaceMin Then interfaceMin = _tempresult
                    If tilemax > interfaceMax Then interfaceMax = tilemax
                End If
            Next

            ' Same pass over outlet_temp, feeding the exit-temperature range.
            For j = 0 To rack_count - 1 ' TO determine no of locations
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        holder(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((rackObject(j).outlet_temp(i)), 0), tmUnit)
                    Next
                    Array.Sort(holder)
                    _tempresult = minExitTemp
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < minExitTemp Then minExitTemp = _tempresult ' Min Ex Temp
                    If tilemax > maxExitTemp Then maxExitTemp = tilemax

                End If
            Next
            For j = 0 To rack_count - 1
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        ' heat_flux is multiplied by 1000 before returnCCapUsingUnit converts it
                        ' to pwUnit. A heat_flux of 1.5 enters the conversion as 1500.
                        holder(i) = returnCCapUsingUnit(rackObject(j).heat_flux(i) * 1000, pwUnit)
                    Next
                    Array.Sort(holder)
                    _tempresult = minrackPOW
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < minrackPOW Then
                        minrackPOW = _tempresult
                    End If
                    If tilemax > maxrackPOW Then
                        maxrackPOW = tilemax
                    End If

                End If
            Next
            ' The temperature unit label is written for every case, and case 4 then replaces it
            ' with the power unit.
            disRackTempUnit(tmUnit)
            Select Case postEntityRack.SelectedIndex
                Case 0
                    minRack.Text = Math.Round(intakemintemrack, 2)
                    maxRack.Text = Math.Round(intakemaxtemrack, 2)
                Case 1
                    minRack.Text = Math.Round(maxexhaustmintemrack, 2)
                    maxRack.Text = Math.Round(maxexhaustmaxtemrack, 2)
                Case 2
                    minRack.Text = Math.Round(interfaceMin, 2)
                    maxRack.Text = Math.Round(interfaceMax, 2)
                Case 3
                    minRack.Text = Math.Round(minExitTemp, 2)
                    maxRack.Text = Math.Round(maxExitTemp, 2)
                Case 4
                    disRackPowerUnit(pwUnit)
                    minRack.Text = Math.Round(minrackPOW, 2)
                    maxRack.Text = Math.Round(maxrackPOW, 2)

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Computes the same five ranges as rackGlob_CheckedChanged_1, but enables the two boxes
    ''' instead of disabling them.
    ''' </summary>
    Private Sub rackClip_CheckedChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles rackClip.CheckedChanged

        If plot_mode Then
            minRack.Enabled = True
            maxRack.Enabled = True
            Dim j, i As Integer
            Dim intakemintemrack, intakemaxtemrack, maxexhaustmintemrack As Double
            Dim maxexhaustmaxtemrack, interfaceMin, interfaceMax As Double
            Dim tilemax, _tempresult As Double
            Dim minrackPOW, maxrackPOW, holder() As Double
            Dim minExitTemp, maxExitTemp As Double
            intakemintemrack = 10000
            intakemaxtemrack = -10000
            maxexhaustmintemrack = 10000
            maxexhaustmaxtemrack = -10000
            interfaceMin = 10000
            interfaceMax = -10000
            minExitTemp = 10000
            maxExitTemp = -10000
            minrackPOW = 10000
            maxrackPOW = -10000

            For j = 0 To rack_count - 1 ' TO determine no of locations
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        holder(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((rackObject(j).min_itemp(i)), 0), tmUnit)
                    Next
                    Array.Sort(holder)
                    ' As in the global handler, a rack with only zero values leaves the running
                    ' minimum as it was.
                    _tempresult = intakemintemrack
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next

                    tilemax = holder(rackObject(j).num)
                    If _tempresult < intakemintemrack Then intakemintemrack = _tempresult
                    If tilemax > intakemaxtemrack Then intakemaxtemrack = tilemax
                End If
            Next

            For j = 0 To rack_count - 1 ' TO determine no of locations
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        holder(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((rackObject(j).max_itemp(i)), 0), tmUnit)
                    Next
                    Array.Sort(holder)
                    _tempresult = maxexhaustmintemrack
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < maxexhaustmintemrack Then maxexhaustmintemrack = _tempresult
                    If tilemax > maxexhaustmaxtemrack Then maxexhaustmaxtemrack = tilemax
                End If
            Next

            For j = 0 To rack_count - 1 ' TO determine no of locations
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        holder(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((rackObject(j).ave_itemp(i)), 0), tmUnit)
                    Next
                    Array.Sort(holder)
                    _tempresult = interfaceMin
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < interfaceMin Then interfaceMin = _tempresult
                    If tilemax > interfaceMax Then interfaceMax = tilemax
                End If
            Next

            For j = 0 To rack_count - 1 ' TO determine no of locations
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        holder(i) = returntempusingUnitAbsolute(returntokelvinAbsolute((rackObject(j).outlet_temp(i)), 0), tmUnit)
                    Next
                    Array.Sort(holder)
                    _tempresult = minExitTemp
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < minExitTemp Then minExitTemp = _tempresult ' Min Ex Temp
                    If tilemax > maxExitTemp Then maxExitTemp = tilemax

                End If
            Next
            For j = 0 To rack_count - 1
                If rackObject(j).flag Then
                    ReDim holder(rackObject(j).num)
                    For i = 0 To rackObject(j).num - 1
                        ' The same 1000 scaling of heat_flux is applied before the pwUnit
                        ' conversion.
                        holder(i) = returnCCapUsingUnit(rackObject(j).heat_flux(i) * 1000, pwUnit)
                    Next
                    Array.Sort(holder)
                    _tempresult = minrackPOW
                    For i = 0 To rackObject(j).num
                        If Not holder(i) = 0 Then
                            _tempresult = holder(i)
                            Exit For
                        End If
                    Next
                    tilemax = holder(rackObject(j).num)
                    If _tempresult < minrackPOW Then
                        minrackPOW = _tempresult
                    End If
                    If tilemax > maxrackPOW Then
                        maxrackPOW = tilemax
                    End If

                End If
            Next
            ' The temperature label is set first, and case 4 then switches it to the power unit.
            disRackTempUnit(tmUnit)
            Select Case postEntityRack.SelectedIndex
                Case 0
                    minRack.Text = Math.Round(intakemintemrack, 2)
                    maxRack.Text = Math.Round(intakemaxtemrack, 2)
                Case 1
                    minRack.Text = Math.Round(maxexhaustmintemrack, 2)
                    maxRack.Text = Math.Round(maxexhaustmaxtemrack, 2)
                Case 2
                    minRack.Text = Math.Round(interfaceMin, 2)
                    maxRack.Text = Math.Round(interfaceMax, 2)
                Case 3
                    minRack.Text = Math.Round(minExitTemp, 2)
                    maxRack.Text = Math.Round(maxExitTemp, 2)
                Case 4
                    disRackPowerUnit(pwUnit)
                    minRack.Text = Math.Round(minrackPOW, 2)
                    maxRack.Text = Math.Round(maxrackPOW, 2)
            End Select
        End If

    End Sub

#End Region

End Class
