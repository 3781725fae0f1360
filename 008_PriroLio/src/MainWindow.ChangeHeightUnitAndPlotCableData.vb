' Converts every stored height and Y value when the user picks a new length unit, cleans object
' names, scales pressures, signals a local socket listener, and colours cable cutouts by airflow
' on the layout drawing. Each height goes from its current unit to feet and then to the target
' unit, so each value's unit must be read before that unit field or combo index is overwritten.
' The four plotting methods share one pattern: fill a value array, fix a min/max range, scale each
' flow to 0..1, turn it into a colour with getColor and draw it with drawRec using a running shape
' index k. Each then passes the rounded range to puttilelabel. The global variants take the range
' from mincfm_cable and maxcfm_cable, while the local variants read it from the mincable and
' maxcable text boxes and clamp values to it.
Imports Welvoro.Comm
Imports Welvoro.RSFLib
Imports System.Math
Imports Welvoro.Comm.Gui
Imports Welvoro.CoolSim
Imports Welvoro.CoolSim.Utilities
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports PriroLio.Design
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Variable declaration"

    '------------------------------------------------------------------------------------------------
    '                                  Variable declaration
    '------------------------------------------------------------------------------------------------
    Private WithEvents wsClient As SocketsClient

#End Region

    '------------------------------------------------------------------------------------------------
    '                                   Form Controls
    '------------------------------------------------------------------------------------------------

    Friend WithEvents createXDVStartYunit As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Each start-Y text box holds a value whose unit is the SelectedIndex of its paired combo box,
    ''' and changetheHeightUnit rewrites the pair together.
    ''' </summary>
    Friend WithEvents createXDVStartY As System.Windows.Forms.TextBox
    Friend WithEvents createXDOStartYunit As System.Windows.Forms.ComboBox
    Friend WithEvents createXDOStartY As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Rescales form inputs and stored objects into unit id, where the Select below names 0 feet, 1
    ''' inch, 2 m, 3 cm and 4 mm. Every conversion reads the old unit before storing id, because
    ''' writing the unit first would convert from the new unit and leave the number unchanged. In
    ''' the crack, rack, supply and block arrays, only entries whose flag is set are converted.
    ''' </summary>
    Public Function changetheHeightUnit(ByVal id As Integer)

        ' Room and plenum heights keep their unit as a text name, so returnToFeet takes the
        ' string, while the other values use returntofeetindex with a numeric index.
        objRoom.RoomHeight = returnUsingUnit(returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit), id)
        objRoom.PlenumHeight = returnUsingUnit(returnToFeet(objRoom.PlenumHeight, objRoom.RoomPUnit), id)
        objRoom.RetPlenumhtinput = returnUsingUnit(returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit), id)
        ' With an id outside 0..4 the values above are already converted but the two string units
        ' stay as they were.
        Select Case id
            Case 0

                objRoom.RoomHUnit = "feet"
                objRoom.RoomPUnit = "feet"
            Case 1

                objRoom.RoomHUnit = "inch"
                objRoom.RoomPUnit = "inch"
            Case 2

                objRoom.RoomHUnit = "m"
                objRoom.RoomPUnit = "m"
            Case 3

                objRoom.RoomHUnit = "cm"
                objRoom.RoomPUnit = "cm"
            Case 4

                objRoom.RoomHUnit = "mm"
                objRoom.RoomPUnit = "mm"
        End Select
        ' The return-plenum unit is stored as the numeric index itself, unlike the two string
        ' units above.
        objRoom.RetPlenumhtunit = id


        'convert vent heights
        crackHeight.Text = returnUsingUnit(returntofeetindex(CDbl(crackHeight.Text), crackHghUnit.SelectedIndex), id)
        ' The combo index changes only after the text was converted using the old index.
        crackHghUnit.SelectedIndex = id
        ' crack_count bounds the used part of crackObject; entries without flag keep both value
        ' and unit, so a later call still converts them correctly from their own unit.
        For i = 0 To crack_count - 1
            If crackObject(i).flag Then
                crackObject(i).Hgh = returnUsingUnit(returntofeetindex(crackObject(i).Hgh, crackObject(i).hghUnit), id)
                crackObject(i).hghUnit = id
            End If
        Next

        'convert Rack Hgh
        RackHgh.Text = returnUsingUnit(returntofeetindex(RackHgh.Text, Rackhunit.SelectedIndex), id)
        Rackhunit.SelectedIndex = id
        ' Each flagged rack records id as its unit, so the next call starts from the new unit.
        For obji = 0 To rack_count - 1
            If rackObject(obji).flag Then
                rackObject(obji).height = returnUsingUnit(returntofeetindex(rackObject(obji).height, rackObject(obji).hunit), id)
                rackObject(obji).hunit = id
            End If
        Next

        ' convert baffle controls
        bafflestartY.Text = returnUsingUnit(returntofeetindex(CDbl(bafflestartY.Text), bafflestartYUnit.SelectedIndex), id)
        ' Start and end Y each have their own combo, so each text is converted with its own old
        ' index.
        bafflestartYUnit.SelectedIndex = id

        baffleEndY.Text = returnUsingUnit(returntofeetindex(CDbl(baffleEndY.Text), baffleEndYUnit.SelectedIndex), id)
        baffleEndYUnit.SelectedIndex = id

        ' Every entry in arlBaffleObject is converted with no flag test, and start and end Y carry
        ' separate units.
        For i = 0 To arlBaffleObject.Count - 1
            arlBaffleObject(i).Sy = returnUsingUnit(returntofeetindex(arlBaffleObject(i).Sy, arlBaffleObject(i).SyUnit), id)
            arlBaffleObject(i).SyUnit = id
            arlBaffleObject(i).Ey = returnUsingUnit(returntofeetindex(arlBaffleObject(i).Ey, arlBaffleObject(i).EyUnit), id)
            arlBaffleObject(i).EyUnit = id
        Next

        ' The XDV and XDO start-Y inputs follow the same order: convert the text, then set the
        ' index.
        createXDVStartY.Text = returnUsingUnit(returntofeetindex(CDbl(createXDVStartY.Text), createXDVStartYunit.SelectedIndex), id)
        createXDVStartYunit.SelectedIndex = id

        createXDOStartY.Text = returnUsingUnit(returntofeetindex(CDbl(createXDOStartY.Text), createXDOStartYunit.SelectedIndex), id)
        createXDOStartYunit.SelectedIndex = id

        ' For each flagged supply entry, both the XDV and the XDO record get their start Y
        ' converted.
        For i = 0 To SupCool_count - 1

            If SupCoolobject(i).flag Then


                SupCoolobject(i).XDV.sy = returnUsingUnit(returntofeetindex(SupCoolobject(i).XDV.sy, SupCoolobject(i).XDV.syunit), id)
                SupCoolobject(i).XDV.syunit = id

                SupCoolobject(i).XDO.sy = returnUsingUnit(returntofeetindex(SupCoolobject(i).XDO.sy, SupCoolobject(i).XDO.syunit), id)
                SupCoolobject(i).XDO.syunit = id

            End If
        Next
        ' convert block controls

        blockHgh.Text = returnUsingUnit(returntofeetindex(CDbl(blockHgh.Text), blockHghUnit.SelectedIndex), id)
        ' blockHgh and blockYDist are both converted before either unit combo changes, so each
        ' still reads its own old index.
        blockYDist.Text = returnUsingUnit(returntofeetindex(CDbl(blockYDist.Text), blockYUnit.SelectedIndex), id)
        blockHghUnit.SelectedIndex = id
        blockYUnit.SelectedIndex = id
        blockYcent.Text = returnUsingUnit(returntofeetindex(CDbl(blockYcent.Text), blockYCentUnit.SelectedIndex), id)
        blockYCentUnit.SelectedIndex = id

        ' The two plane cylinders hold a value and unit pair outside the block array and are
        ' converted the same way.
        yzplanecyl.cylyzplaneyinput = returnUsingUnit(returntofeetindex(yzplanecyl.cylyzplaneyinput, yzplanecyl.cylyzplaneyunit), id)
        yzplanecyl.cylyzplaneyunit = id

        xyplanecyl.cylxyplaneyinput = returnUsingUnit(returntofeetindex(xyplanecyl.cylxyplaneyinput, xyplanecyl.cylxyplaneyunit), id)
        xyplanecyl.cylxyplaneyunit = id

        BlockstartY.Text = returnUsingUnit(returntofeetindex(CDbl(BlockstartY.Text), BlockSYUnit.SelectedIndex), id)
        blockReghgh.Text = returnUsingUnit(returntofeetindex(CDbl(blockReghgh.Text), BlockHghregUnit.SelectedIndex), id)
        BlockSYUnit.SelectedIndex = id
        BlockHghregUnit.SelectedIndex = id

        BlockIrregY.Text = returnUsingUnit(returntofeetindex(CDbl(BlockIrregY.Text), BlockIrregYUnit.SelectedIndex), id)
        BlockIrregHgh.Text = returnUsingUnit(returntofeetindex(CDbl(BlockIrregHgh.Text), BlockIrregHghUnit.SelectedIndex), id)
        BlockIrregYUnit.SelectedIndex = id
        BlockIrregHghUnit.SelectedIndex = id


        ' Each flagged block converts its cube, cylinder, regular polygon and irregular polygon
        ' fields alike; no shape type is checked here.
        For i = 0 To block_count - 1
            If blockObject(i).flag Then

                '******************************************array block cub********************************************************
                blockObject(i).cub.Ydist = returnUsingUnit(returntofeetindex(blockObject(i).cub.Ydist, blockObject(i).cub.yunit), id)
                blockObject(i).cub.yunit = id

                blockObject(i).cub.height = returnUsingUnit(returntofeetindex(blockObject(i).cub.height, blockObject(i).cub.hUnit), id)
                blockObject(i).cub.hUnit = id
                '******************************************array block cyl*******************************************************
                blockObject(i).cyl.Ycent = returnUsingUnit(returntofeetindex(blockObject(i).cyl.Ycent, blockObject(i).cyl.yUnit), id)
                blockObject(i).cyl.yUnit = id
                ' A cylinder's height is converted only when vert is true; otherwise its height
                ' and unit are left as they were.
                If blockObject(i).cyl.vert Then
                    blockObject(i).cyl.height = returnUsingUnit(returntofeetindex(blockObject(i).cyl.height, blockObject(i).cyl.hUnit), id)
                    blockObject(i).cyl.hUnit = id
                End If
                '******************************************array block Poly*******************************************************
                'array block polly reg
                blockObject(i).poly.reg.StartY = returnUsingUnit(returntofeetindex(blockObject(i).poly.reg.StartY, blockObject(i).poly.reg.sYUnit), id)
                blockObject(i).poly.reg.sYUnit = id

                blockObject(i).poly.reg.height = returnUsingUnit(returntofeetindex(blockObject(i).poly.reg.height, blockObject(i).poly.reg.hUnit), id)
                blockObject(i).poly.reg.hUnit = id

                'array block polly irreg

                For obji = 0 To blockObject(i).poly.irreg.num - 1

                    ' Only the first irreg.num vertices are converted, and each vertex carries its
                    ' own Y unit.
                    blockObject(i).poly.irreg.vert(obji).y = returnUsingUnit(returntofeetindex(blockObject(i).poly.irreg.vert(obji).y, blockObject(i).poly.irreg.vert(obji).yunit), id)
                    blockObject(i).poly.irreg.vert(obji).yunit = id

                Next
                blockObject(i).poly.irreg.height = returnUsingUnit(returntofeetindex(blockObject(i).poly.irreg.height, blockObject(i).poly.irreg.hunit), id)
                blockObject(i).poly.irreg.hunit = id

            End If
        Next

    End Function

    ''' <summary>
    ''' Builds a name with a leading digit replaced by C and each listed punctuation mark or space
    ''' replaced by an underscore. An empty or Nothing name raises an exception inside the Try. The
    ''' empty Catch then lets the function end without a Return, so it gives Nothing.
    ''' </summary>
    Public Function changetheName(ByVal obname As String) As String

        Try

            If Char.IsDigit(obname.Chars(0)) Then

                ' Only the first character is swapped, so later copies of that digit stay. For
                ' example, "1A1" becomes "CA1".
                obname = "C" & obname.Substring(1)

            End If


            ' Replacements run in turn on the current string. For example, "3 Rack-A.1" becomes "C
            ' Rack-A.1" above and then "C_Rack_A_1" once the space, dash and dot are replaced.
            obname = obname.Replace("%", "_")
            obname = obname.Replace(" ", "_")
            obname = obname.Replace("&", "_")
            obname = obname.Replace("!", "_")
            obname = obname.Replace("`", "_")
            obname = obname.Replace("$", "_")
            obname = obname.Replace("*", "_")
            obname = obname.Replace("(", "_")
            obname = obname.Replace(")", "_")
            obname = obname.Replace("{", "_")
            obname = obname.Replace("}", "_")
            obname = obname.Replace("[", "_")
            obname = obname.Replace("]", "_")
            obname = obname.Replace("/", "_")
            obname = obname.Replace("\", "_")
            obname = obname.Replace("|", "_")
            obname = obname.Replace(";", "_")
            obname = obname.Replace("'", "_")
            obname = obname.Replace("""", "_")
            obname = obname.Replace("<", "_")
            obname = obname.Replace(">", "_")
            obname = obname.Replace("?", "_")
            obname = obname.Replace("+", "_")
            obname = obname.Replace("#", "_")
            obname = obname.Replace("=", "_")
            obname = obname.Replace(".", "_")
            obname = obname.Replace("-", "_")

            Return obname

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Multiplies a pressure by the factor for unit id and rounds to three decimals. Id 0 and any
    ''' id other than 1 or 2 leave the number unscaled. For val = 2, id 1 gives 498, and id 2 gives
    ''' 498 / 47.88, about 10.401.
    ''' </summary>
    Public Function returnPresusingunit(ByVal val As Double, ByVal id As Integer)

        If id = 0 Then
            val = 1 * val

        ElseIf id = 1 Then
            val = 249 * val

        ElseIf id = 2 Then
            val = 249 * val / 47.88

        End If
        Return Round(val, 3)
    End Function

    ''' <summary>
    ''' Connects wsClient to port num on the local machine, sends the ASCII bytes of job_reload and
    ''' disconnects straight away; it reads no reply and needs wsClient to be assigned beforehand.
    ''' </summary>
    Public Function openASocket(ByVal num As Integer)


        wsClient.Connect("localhost", num)


        wsClient.SendData(System.Text.Encoding.ASCII.GetBytes("job_reload"))
        wsClient.Disconnect()

    End Function

    ''' <summary>
    ''' Colours the cable cutouts that sit in rack slots, using the global range
    ''' mincfm_cable..maxcfm_cable. The count, fill and draw loops walk the flagged racks and slots
    ''' in the same order, so index i refers to the same cutout in each loop.
    ''' </summary>
    Public Function plotcc_rackglobdata()

        Dim value() As Double
        Dim obcount = 0, s, i As Integer
        Dim minDouble As Double = 1.0E+10
        Dim maxDouble As Double = -1.0E+10
        Dim max, min, used, j, e As Double
        Dim k As Integer = 0
        Dim wid, ht As Double
        ' Counting pass: ReDim value(obcount) sets the upper bound, so the array has obcount + 1
        ' elements.
        For Nx = 0 To rack_count - 1
            If rackObject(Nx).flag Then
                For Ny = 0 To rackObject(Nx).num - 1
                    If rackObject(Nx).cable.cable(Ny) Then
                        obcount = obcount + 1
                    Else
                        Continue For
                    End If

                Next
            End If
        Next

        ReDim value(obcount)

        i = 0
        ' s selects the plotted quantity; the branches below compute values only when s is 0.
        s = postentitycable.SelectedIndex

        wid = 0
        ht = 0
        max = 0
        min = 0
        ' Fill pass: each cutout's flow goes through SI into the display unit frUnit and is stored
        ' in cutout order.
        For Nx = 0 To rack_count - 1
            If rackObject(Nx).flag Then
                For Ny = 0 To rackObject(Nx).num - 1
                    If rackObject(Nx).cable.cable(Ny) Then


                        value(i) = returnFlowUsingUnit(returnFlowtoSi(rackObject(Nx).cable.coolscfm(Ny), 0), frUnit)

                        If value(i) <= minDouble Then
                            minDouble = value(i)
                        End If

                        If value(i) >= maxDouble Then
                            maxDouble = value(i)
                        End If
                        i = i + 1
                    Else
                        Continue For

                    End If

                Next
            End If
        Next

        ' The colour scale uses the global cable limits, whatever the values gathered above.
        minDouble = mincfm_cable
        maxDouble = maxcfm_cable
        ' max keeps the real upper limit for the legend, because maxDouble is about to become the
        ' span.
        max = maxDouble

        ' Example: limits 50 and 250 give a span of 200, so a flow of 150 becomes (150 - 50) / 200
        ' = 0.5. Equal limits skip the subtraction and divide by the limit itself; with 100 and
        ' 100, a flow of 100 maps to 0.
        If minDouble = maxDouble Then
        Else
            maxDouble = maxDouble - minDouble
        End If
        i = 0
        For Nx = 0 To rack_count - 1
            If rackObject(Nx).flag Then

                j = rackObject(Nx).rackGraphicobject.X
                used = rackObject(Nx).rackGraphicobject.Y


                ' With rackAlign 0 the rack is split into num equal slots along its width;
                ' otherwise the split runs along its height. A 120-wide rack with 4 slots gives
                ' slots 30 wide.
                If rackObject(Nx).rackAlign = 0 Then
                    wid = rackObject(Nx).rackGraphicobject.Width / rackObject(Nx).num
                    ht = rackObject(Nx).rackGraphicobject.Height
                Else
                    wid = rackObject(Nx).rackGraphicobject.Width
                    ht = rackObject(Nx).rackGraphicobject.Height / rackObject(Nx).num
                End If

                For Ny = 0 To rackObject(Nx).num - 1

                    If rackObject(Nx).cable.cable(Ny) Then

                        If s <> 0 Then


                        Else

                            discableFlowunit(frUnit)
                            ' The flow is scaled for getColor without clamping, so flows outside
                            ' the global limits give results below 0 or above 1.
                            value(i) = (returnFlowUsingUnit(rackObject(Nx).cable.coolscfm(Ny), frUnit) - minDouble) / maxDouble

                            cracLbText.Text = "Average flow rate though Cable Cutouts (" & mincableunit.Text & ")"
                            legtext.Text = "Average flow rate though Cable Cutouts (" & mincableunit.Text & ")"

                        End If
                        ' The marker is a square of side e, half of convertGraphLength, whatever
                        ' the slot size.
                        e = 0.5 * convertGraphLength

                        ' The square is centred across the slot and set 0.2 e in from one edge.
                        ' flowDir 0 picks the high-Y edge, or the high-X edge when rackAlign is
                        ' not 0, and any other flowDir picks the low edge. With j = 0, wid = 30
                        ' and e = 10, the square spans X 10 to 20.
                        If rackObject(Nx).rackAlign = 0 Then
                            If rackObject(Nx).flowDir = 0 Then


                                drawRec(j + 0.5 * (wid - e), used + ht - (1.2 * e), e, e, getColor(value(i)), k, True, Color.Black, 2)
                            Else

                                drawRec(j + 0.5 * (wid - e), used + 0.2 * e, e, e, getColor(value(i)), k, True, Color.Black, 2)

                            End If
                        Else
                            If rackObject(Nx).flowDir = 0 Then

                                drawRec(j + wid - 1.2 * e, used + 0.5 * (ht - e), e, e, getColor(value(i)), k, True, Color.Black, 2)

                            Else
                                drawRec(j + (0.2 * e), used + 0.5 * (ht - e), e, e, getColor(value(i)), k, True, Color.Black, 2)

                            End If

                        End If
                        ' k counts every shape drawn and is the index passed to drawRec; i
                        ' advances only for cutouts, matching the fill order.
                        k = k + 1
                        i = i + 1
                    End If


                    ' The slot cursor moves on for every slot, with or without a cutout, so each
                    ' marker stays inside its own slot.
                    If rackObject(Nx).rackAlign = 0 Then
                        j = j + wid
                    Else
                        used = used + ht
                    End If
                Next

            End If
        Next

        ' Legend limits are rounded to whole numbers when frUnit is 0 and to two decimals
        ' otherwise; the legend gets the real maximum, not the span.
        If frUnit = 0 Then

            minDouble = Math.Round(minDouble, 0)
            max = Math.Round(max)

        Else

            minDouble = Math.Round(minDouble, 2)
            max = Math.Round(max, 2)

        End If

        puttilelabel(minDouble, max)

    End Function


    ''' <summary>
    ''' Colours each standalone cable cutout object across its whole graphic rectangle, on the same
    ''' global scale as the rack version. value is indexed by object position, so entries for
    ''' unflagged objects stay 0 and are not drawn.
    ''' </summary>
    Public Function plotcableglobdata()

        Dim value() As Double
        Dim i, s As Integer
        Dim minDouble As Double = mincfm_cable
        Dim maxDouble As Double = maxcfm_cable
        Dim max, min, used As Double
        Dim k As Integer = 0
        Dim wid, ht As Double

        ' cable_count is the upper bound here, leaving one element more than there are objects.
        ReDim value(cable_count)

        s = postentitycable.SelectedIndex
        For i = 0 To cable_count - 1
            If cableObject(i).flag Then
                If s <> 0 Then


                Else
                    ' For s = 0 the flow goes through SI into frUnit before the min/max checks.
                    value(i) = returnFlowUsingUnit(returnFlowtoSi(cableObject(i).coolcfm, 0), frUnit)

                    If value(i) <= minDouble Then
                        minDouble = value(i)
                    End If

                    If value(i) >= maxDouble Then
                        maxDouble = value(i)
                    End If
                End If
            End If
        Next

        ' As in the rack version, the global limits set the scale, and max keeps the upper limit
        ' for the legend.
        minDouble = mincfm_cable
        maxDouble = maxcfm_cable
        max = maxDouble

        If minDouble = maxDouble Then
        Else
            maxDouble = maxDouble - minDouble
        End If

        For i = 0 To cable_count - 1
            If cableObject(i).flag Then

                If s <> 0 Then

                Else

                    discableFlowunit(frUnit)
                    ' Unclamped scaling: a flow above the global maximum gives a value above 1.
                    value(i) = (returnFlowUsingUnit(cableObject(i).coolcfm, frUnit) - minDouble) / maxDouble

                    cracLbText.Text = "Average flow rate though Cable Cutouts (" & mincableunit.Text & ")"
                    legtext.Text = "Average flow rate though Cable Cutouts (" & mincableunit.Text & ")"
                End If

                ' min is reused as the X coordinate; the cutout fills its own stored rectangle, so
                ' convertGraphLength plays no part in its size.
                min = cableObject(i).cablegraphicobject.X
                used = cableObject(i).cablegraphicobject.Y
                wid = cableObject(i).cablegraphicobject.Width
                ht = cableObject(i).cablegraphicobject.Height

                drawRec(min, used, wid, ht, getColor(value(i)), k, True, Color.Black, 2)
                k = k + 1
            End If
        Next
        If frUnit = 0 Then

            minDouble = Math.Round(minDouble, 0)
            max = Math.Round(max)

        Else

            minDouble = Math.Round(minDouble, 2)
            max = Math.Round(max, 2)

        End If

        puttilelabel(minDouble, max)

    End Function


    ''' <summary>
    ''' Draws the same rack-slot markers as plotcc_rackglobdata, but the range comes from the
    ''' mincable and maxcable text boxes, rounded to two decimals, and each value is clamped to that
    ''' range.
    ''' </summary>
    Public Function plotcc_racklocdata()

        Dim value() As Double
        Dim obcount, s, i As Integer
        Dim minDouble As Double = 1.0E+10
        Dim maxDouble As Double = -1.0E+10
        Dim max, min, used, j, e As Double
        Dim k As Integer = 0
        Dim wid, ht As Double
        For Nx = 0 To rack_count - 1
            If rackObject(Nx).flag Then
                For Ny = 0 To rackObject(Nx).num - 1
                    If rackObject(Nx).cable.cable(Ny) Then
                        obcount = obcount + 1
                    Else
                        Continue For
                    End If

                Next
            End If
        Next

        ' Sized from the counting pass above, with one spare element as in the global version.
        ReDim value(obcount)

        i = 0
        s = postentitycable.SelectedIndex

        wid = 0
        ht = 0
        max = 0
        min = 0
        For Nx = 0 To rack_count - 1
            If rackObject(Nx).flag Then
                For Ny = 0 To rackObject(Nx).num - 1
                    If rackObject(Nx).cable.cable(Ny) Then

                        ' This pass stores the raw coolscfm with no unit conversion.
                        value(i) = rackObject(Nx).cable.coolscfm(Ny)

                        i = i + 1
                    Else
                        Continue For

                    End If

                Next
            End If
        Next

        ' CDbl needs both boxes to hold numbers in the current culture's format.
        minDouble = Math.Round(CDbl(mincable.Text), 2)
        maxDouble = Math.Round(CDbl(maxcable.Text), 2)

        max = maxDouble
        If minDouble = maxDouble Then
        Else
            maxDouble = maxDouble - minDouble
        End If
        i = 0
        For Nx = 0 To rack_count - 1
            If rackObject(Nx).flag Then

                j = rackObject(Nx).rackGraphicobject.X
                used = rackObject(Nx).rackGraphicobject.Y

                If rackObject(Nx).rackAlign = 0 Then
                    wid = rackObject(Nx).rackGraphicobject.Width / rackObject(Nx).num
                    ht = rackObject(Nx).rackGraphicobject.Height
                Else
                    wid = rackObject(Nx).rackGraphicobject.Width
                    ht = rackObject(Nx).rackGraphicobject.Height / rackObject(Nx).num
                End If

                For Ny = 0 To rackObject(Nx).num - 1

                    If rackObject(Nx).cable.cable(Ny) Then

                        Dim cableval As Double

                        If s <> 0 Then


                        Else

                            discableFlowunit(frUnit)
                            ' A first value from the raw flow; the checks below replace it with
                            ' the clamped result for the converted flow cableval whenever cableval
                            ' is a number.
                            value(i) = (rackObject(Nx).cable.coolscfm(Ny) - minDouble) / maxDouble
                            cableval = returnFlowUsingUnit(rackObject(Nx).cable.coolscfm(Ny), frUnit)
                            ' Clamping example: limits 100 and 300 give a span of 200, so 250 maps
                            ' to 0.75, 50 to 0 and 400 to 1.
                            If cableval >= minDouble And cableval <= max Then
                                value(i) = (cableval - minDouble) / maxDouble
                            End If
                            If cableval < minDouble Then
                                value(i) = 0
                            End If
                            If cableval > max Then
                                value(i) = 1
                            End If
                            cracLbText.Text = "Average flow rate though Cable Cutouts (" & mincableunit.Text & ")"
                            legtext.Text = "Average flow rate though Cable Cutouts (" & mincableunit.Text & ")"

                        End If
                        ' Marker size and placement match the global rack version, so switching
                        ' between the two variants moves no squares.
                        e = 0.5 * convertGraphLength
                        If rackObject(Nx).rackAlign = 0 Then
                            If rackObject(Nx).flowDir = 0 Then


                                drawRec(j + 0.5 * (wid - e), used + ht - (1.2 * e), e, e, getColor(value(i)), k, True, Color.Black, 2)
                            Else

                                drawRec(j + 0.5 * (wid - e), used + 0.2 * e, e, e, getColor(value(i)), k, True, Color.Black, 2)

                            End If
                        Else
                            If rackObject(Nx).flowDir = 0 Then

                                drawRec(j + wid - 1.2 * e, used + 0.5 * (ht - e), e, e, getColor(value(i)), k, True, Color.Black, 2)

                            Else
                                drawRec(j + (0.2 * e), used + 0.5 * (ht - e), e, e, getColor(value(i)), k, True, Color.Black, 2)

                            End If

                        End If
                        k = k + 1
                        i = i + 1
                    End If

                    If rackObject(Nx).rackAlign = 0 Then
                        j = j + wid
                    Else
                        used = used + ht
                    End If
                Next

            End If
        Next

        If frUnit = 0 Then

            minDouble = Math.Round(minDouble, 0)
            max = Math.Round(max)

        Else

            minDouble = Math.Round(minDouble, 2)
            max = Math.Round(max, 2)

        End If

        puttilelabel(minDouble, max)

    End Function

    ''' <summary>
    ''' Fills each flagged standalone cutout with a colour on the range typed into mincable and
    ''' maxcable, clamping flows outside it to the ends of the scale.
    ''' </summary>
    Public Function plotcablelocdata()

        Dim value() As Double
        Dim i, s As Integer
        Dim minDouble As Double = 1.0E+10
        Dim maxDouble As Double = -1.0E+10
        Dim max, min, used As Double
        Dim k As Integer = 0
        Dim wid, ht As Double

        ' One element per object position plus one spare, with index i matching cableObject.
        ReDim value(cable_count)
        s = postentitycable.SelectedIndex
        ' The limits are rounded to two decimals before use, so the legend and the scale share the
        ' same values.
        minDouble = Math.Round(CDbl(mincable.Text), 2)
        maxDouble = Math.Round(CDbl(maxcable.Text), 2)

        max = maxDouble
        If minDouble = maxDouble Then
        Else
            maxDouble = maxDouble - minDouble
        End If
        For i = 0 To cable_count - 1
            If cableObject(i).flag Then

                If s <> 0 Then

                Else

                    discableFlowunit(frUnit)


                    cracLbText.Text = "Average flow rate through Cable Cutouts (" & mincableunit.Text & ")"
                    legtext.Text = "Average flow rate through Cable Cutouts (" & mincableunit.Text & ")"
                    Dim cableval As Double
                    ' The flow is converted into frUnit and then clamped: with limits 0 and 200, a
                    ' flow of 50 gives 0.25 and a flow of 250 gives 1.
                    cableval = returnFlowUsingUnit(cableObject(i).coolcfm, frUnit)
                    If cableval >= minDouble And cableval <= max Then
                        value(i) = (cableval - minDouble) / maxDouble
                    End If
                    If cableval < minDouble Then
                        value(i) = 0
                    End If
                    If cableval > max Then
                        value(i) = 1
                    End If

                End If

                ' The cutout's stored rectangle sets position and size; k still advances once for
                ' each drawn cutout.
                min = cableObject(i).cablegraphicobject.X
                used = cableObject(i).cablegraphicobject.Y
                wid = cableObject(i).cablegraphicobject.Width
                ht = cableObject(i).cablegraphicobject.Height

                drawRec(min, used, wid, ht, getColor(value(i)), k, True, Color.Black, 2)
                k = k + 1
            End If
        Next

        ' Rounding matches the other variants before the limits go to puttilelabel.
        If frUnit = 0 Then

            minDouble = Math.Round(minDouble, 0)
            max = Math.Round(max)

        Else

            minDouble = Math.Round(minDouble, 2)
            max = Math.Round(max, 2)

        End If

        puttilelabel(minDouble, max)
    End Function
End Class
