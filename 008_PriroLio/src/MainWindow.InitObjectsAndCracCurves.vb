' Sums the floor area taken by placed objects, selects a named object on the design surface, reads
' the screen size, resets default inputs for blocks, grills, racks and room fields, converts
' cooling performance curves into the current display units, and draws the room rectangle with its
' axis arrows and labels. The methods share the form's object collections, in which a true flag
' marks a live entry, the unit indices ldUnit, frUnit, tmUnit and cpUnit, and the pixel scale
' convertGraphLength. CreateobjRoom sets that scale, and CalObjectArea divides CRAC sizes by it,
' so CRAC areas depend on the room having been drawn first. Each curve converter reads a curve's
' stored unit fields before overwriting them with the target units.
Imports PriroLio.BaseUtils
Imports Welvoro.CoolSim
Imports PriroLio.GraphicObjects
Imports Welvoro.Comm.Graphics.UI
Imports System.Reflection
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports PriroLio.GraphObjects
Imports PriroLio.TileSpecificationModule
Imports PriroLio.SchemaConstants
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Unit selectors for plenum thickness and room height. InitTheCreateValues reads them to
    ''' convert the matching text boxes and then resets them to ldUnit.
    ''' </summary>
    Friend WithEvents roomptUnit As System.Windows.Forms.ComboBox
    Friend WithEvents roomhghUnit As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Vertical snap step, set by setTheSnapOptions from the dialog value after conversion into
    ''' unit index 1.
    ''' </summary>
    Private Delta_y As Double
    ''' <summary>
    ''' Performance curve whose flow, thermostat and per-point data SetPcurveforCRAC rewrites into
    ''' the current units.
    ''' </summary>
    Private LoadCurve As PerformCurve
    Private objName As String
    'Declaration to Support Multiple Graphical object placement
    Private arrowObject1 As GraphicObject
    Private arrowObject2 As GraphicObject
    ''' <summary>
    ''' Hold the Length(X) and Width(Z) labels that CreateobjRoom places beside the two axis arrows;
    ''' all four objects are typed GRID.
    ''' </summary>
    Private textObject1 As GraphicObject
    Private textObject2 As GraphicObject

    '                       For Creating ROOM GRAPHIC OBJECT
    'Cable Cutout Object Module

    Public Function CalObjectArea()
        ' Adds up the footprints of live CRACs, racks, vent tiles and blocks, and returns the
        ' total as an untyped value. It gives 0 when every count is zero or no entry is flagged.
        Dim i As Integer = 0
        Dim objectarea As Double
        Dim crac_area As Double
        Dim rack_area As Double
        Dim tile_area As Double
        Dim block_area As Double
        Dim tempval As Double
        ' Only CRACs with CrackStatus 0 and FlowType 0 count. Their Len and Wid are held in graph
        ' pixels, so each is divided by convertGraphLength before being passed through
        ' returntofeetindex with unit index 0.
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If crackObject(i).CrackStatus = 0 Then
                    If crackObject(i).FlowType = 0 Then
                        ' Each side is rounded to three decimals before the multiplication, so the
                        ' product is built from rounded sides rather than being rounded itself.
                        objectarea = System.Math.Round(returntofeetindex(crackObject(i).Len / convertGraphLength, 0), 3) _
                                    * System.Math.Round(returntofeetindex(crackObject(i).Wid / convertGraphLength, 0), 3)
                        crac_area = crac_area + objectarea
                    End If
                End If
            End If
        Next
        For i = 0 To rack_count - 1
            If rackObject(i).flag = True Then
                ' Each rack entry stands for a row of num racks, so one rack's length times width,
                ' each converted from its own unit index, is multiplied by num.
                tempval = returntofeetindex(rackObject(i).length, rackObject(i).lunit) _
                                    * returntofeetindex(rackObject(i).width, rackObject(i).wunit) * rackObject(i).num
                rack_area = rack_area + tempval
            End If
        Next
        For i = 0 To tile_count - 1
            If tileobject(i).flag = True Then
                ' Each tile counts as a fixed area of 4 regardless of unit, so an entry with num =
                ' 5 adds 20.
                tempval = tileobject(i).num * 4
                tile_area = tile_area + tempval
            End If
        Next
        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                ' Only blocks with loc 3, or with loc 0 and a cub.Ydist of 0, count toward floor
                ' area; blocks at any other loc or height are skipped.
                If (blockObject(i).loc = 0 And blockObject(i).cub.Ydist = 0) Or blockObject(i).loc = 3 Then
                    tempval = returntofeetindex(blockObject(i).cub.length, blockObject(i).cub.lUnit) _
                                   * returntofeetindex(blockObject(i).cub.width, blockObject(i).cub.wUnit)
                    block_area = block_area + tempval
                End If
            End If
        Next
        ' The four partial sums are kept apart only for readability; the caller gets their plain
        ' total.
        Return (crac_area + rack_area + tile_area + block_area)
    End Function
    'For highlighting the selected objects
    Public Function HighLightTheObject(ByVal objName As String, ByVal objType As String) As Integer
        ' Matches objType exactly, including case, so "Supplemental Cooling" must be passed in
        ' mixed case. The first live entry whose name equals objName becomes the surface's
        ' selected object. An unknown type or no match leaves the selection unchanged.
        Dim i As Integer
        Select Case objType
            Case "CRAC"
                ' The CRAC search is bounded by crack_count, while the other types are bounded by
                ' their collection's Count.
                For i = 0 To crack_count - 1
                    If crackObject(i).flag = True Then
                        If (crackObject(i).name = objName) Then
                            DesignSurface1.SelectedObject = crackObject(i).crackGraphicObject
                            Exit For
                        End If

                    End If
                Next
            Case "ROW OF RACK"
                For i = 0 To rackObject.Count - 1
                    If rackObject(i).flag = True Then
                        If (rackObject(i).name = objName) Then
                            DesignSurface1.SelectedObject = rackObject(i).rackGraphicobject
                            Exit For
                        End If
                    End If
                Next
            Case "CABLE CUTOUT"
                For i = 0 To cableObject.Count - 1
                    If cableObject(i).flag = True Then
                        If (cableObject(i).name = objName) Then
                            DesignSurface1.SelectedObject = cableObject(i).cablegraphicobject
                            Exit For
                        End If
                    End If
                Next
            Case "BLOCK"
                For i = 0 To blockObject.Count - 1
                    If blockObject(i).flag = True Then
                        If (blockObject(i).name = objName) Then
                            DesignSurface1.SelectedObject = blockObject(i).blockgraphicobject
                            Exit For
                        End If
                    End If
                Next
            Case "Supplemental Cooling"
                For i = 0 To SupCoolobject.Count - 1
                    If SupCoolobject(i).flag = True Then
                        If (SupCoolobject(i).name = objName) Then
                            DesignSurface1.SelectedObject = SupCoolobject(i).SupCoolGraphicobject
                            Exit For
                        End If
                    End If
                Next
            Case "BAFFLE"
                ' Baffles come from arlBaffleObject as untyped items, so each one is assigned to a
                ' BaffleVO variable before its flag and name are read.
                For i = 0 To arlBaffleObject.Count - 1
                    Dim baffObject1 As BaffleVO
                    baffObject1 = New BaffleVO
                    baffObject1 = arlBaffleObject.Item(i)
                    If baffObject1.flag = True Then
                        If (baffObject1.name = objName) Then
                            DesignSurface1.SelectedObject = baffObject1.baffleGraphicObject
                            Exit For
                        End If
                    End If
                Next
            Case "GRILL"
                For i = 0 To grilobject.Count - 1
                    If grilobject(i).flag = True Then
                        If (grilobject(i).name = objName) Then
                            DesignSurface1.SelectedObject = grilobject(i).grilGraphicobject
                            Exit For
                        End If
                    End If
                Next
            Case "VENT TILES"
                For i = 0 To tileobject.Count - 1
                    If tileobject(i).flag = True Then
                        If (tileobject(i).name = objName) Then
                            DesignSurface1.SelectedObject = tileobject(i).tileGraphicobject
                            Exit For
                        End If
                    End If
                Next

        End Select
    End Function

    Public Function ReturnScreenResolution() As Integer()
        ' Parses the text form of the screen size. For example, "{Width=1920, Height=1080}" loses
        ' its braces, splits at the comma into "Width=1920" and " Height=1080", and drops the
        ' first 6 and 8 characters to leave 1920 and 1080. resArr has three slots, and index 2
        ' stays 0.
        Dim resArr(2) As Integer
        Dim mystring As String
        mystring = My.Computer.Screen.Bounds.Size.ToString
        mystring = mystring.Substring(1, mystring.Length - 2)
        Dim arr As String() = mystring.Split(New Char() {","c})
        Dim widthText As String = arr(0)
        widthText = widthText.Substring(6, widthText.Length - 6)
        Dim heightText As String = arr(1)
        heightText = heightText.Substring(8, heightText.Length - 8)
        resArr(0) = CInt(widthText)
        resArr(1) = CInt(heightText)
        Return resArr
    End Function

    Public Sub initBlock()
        ' Sets up the default cylindrical block as vertical in plane 0. Both the x-y and y-z plane
        ' inputs get position 0, 2, 0, radius 1 and height 2, with unit index 0.
        cylBlock1.vert = True
        cylBlock1.plane = 0
        xyplanecyl.cylxyplanexinput = 0
        xyplanecyl.cylxyplaneyinput = 2
        xyplanecyl.cylxyplanezinput = 0
        xyplanecyl.cylxyplanerinput = 1
        xyplanecyl.cylxyplanehinput = 2
        xyplanecyl.cylxyplanexunit = 0
        xyplanecyl.cylxyplanexunit = 0
        xyplanecyl.cylxyplanexunit = 0
        xyplanecyl.cylxyplanexunit = 0
        xyplanecyl.cylxyplanexunit = 0
        'y-z
        yzplanecyl.cylyzplanexinput = 0
        yzplanecyl.cylyzplaneyinput = 2
        yzplanecyl.cylyzplanezinput = 0
        yzplanecyl.cylyzplanerinput = 1
        yzplanecyl.cylyzplanehinput = 2
        yzplanecyl.cylyzplanexunit = 0
        yzplanecyl.cylyzplanexunit = 0
        yzplanecyl.cylyzplanexunit = 0
        yzplanecyl.cylyzplanexunit = 0
        yzplanecyl.cylyzplanexunit = 0
    End Sub

    Public Sub initGril()
        ' Resets the grill creation defaults: a single visible grill named Grill_0 of size 4 by 2
        ' at offsets 2 and 2, with 50 percent open area, unit index 0 throughout, and Wheat
        ' colour.
        GrillModule.name = "Grill_0"
        GrillModule.align = 0
        GrillModule.xdist = 2
        GrillModule.zdist = 2
        GrillModule.lenh = 4
        GrillModule.widh = 2
        GrillModule.xunit = 0
        GrillModule.zunit = 0
        GrillModule.lunit = 0
        GrillModule.wunit = 0
        GrillModule.numg = 1
        GrillModule.visibility = True
        GrillModule.peropenAreainput = 50
        GrillModule.peropenAreaUnit = 0
        GrillModule.inds = False
        GrillModule.clr = Color.Wheat
    End Sub

    Public Sub setTheSnapOptions()
        Dim snFrm As New SnapOptionsForm
        ' The step values change only when the dialog returns OK; on cancel the previous snap
        ' steps stay. CDbl throws on non-numeric text, and each value is converted from its chosen
        ' unit and then into unit index 1.
        If snFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
            'now get the values
            Delta_x = returnUsingUnit(returntofeetindex(CDbl(snFrm.xVal.Text), snFrm.xvalUnit.SelectedIndex), 1)
            Delta_y = returnUsingUnit(returntofeetindex(CDbl(snFrm.yVal.Text), snFrm.yvalUnit.SelectedIndex), 1)
            Delta_z = returnUsingUnit(returntofeetindex(CDbl(snFrm.zVal.Text), snFrm.zvalUnit.SelectedIndex), 1)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Copied from CreateRoomDataForm (and itself derived from initter Method)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitTheCreateValues()
        ' Each dimension is converted using its combo's current SelectedIndex, so the combos must
        ' be switched to ldUnit only after all four conversions. Switching them first would turn
        ' every conversion into a no-op.
        roomLength.Text = returnUsingUnit(returntofeetindex(CDbl(roomLength.Text), roomlenUnit.SelectedIndex), ldUnit)
        roomWidth.Text = returnUsingUnit(returntofeetindex(CDbl(roomWidth.Text), roomwidUnit.SelectedIndex), ldUnit)
        roomHeight.Text = returnUsingUnit(returntofeetindex(CDbl(roomHeight.Text), roomhghUnit.SelectedIndex), ldUnit)
        roomplenThick.Text = returnUsingUnit(returntofeetindex(CDbl(roomplenThick.Text), roomptUnit.SelectedIndex), ldUnit)
        roomlenUnit.SelectedIndex = ldUnit
        roomwidUnit.SelectedIndex = ldUnit
        roomhghUnit.SelectedIndex = ldUnit
        roomptUnit.SelectedIndex = ldUnit
    End Sub

    Public Sub InittheRack()
        ' Restores the rack creation defaults: make 1, model 0, no VED, and every dimension and
        ' unit index set to zero.
        createrackMake = 1
        createrackModel = 0
        createrackVED = False
        createrackVEDLength = 0
        createrackVEDLengthUnit = 0
        createRackwid = 0
        createRacklid = 0
        createRackhid = 0
        createRacklidU = 0
        createRackwidU = 0
        createRackhidU = 0

    End Sub

    Public Sub SetPcurveforCRAC()
        'pcurve initializations
        LoadCurve.flowRate = returnFlowUsingUnit(returnFlowtoSi(LoadCurve.flowRate, LoadCurve.flowRateUnit), frUnit)
        LoadCurve.flowRateUnit = frUnit
        LoadCurve.tstat = returntempusingUnitAbsolute(returntokelvinAbsolute(LoadCurve.tstat, LoadCurve.tstatu), tmUnit)
        LoadCurve.tstatu = tmUnit
        Dim i As Integer
        ' Converts points 0 through num - 1. data2's meaning depends on method: 0 is a capacity in
        ' heatu, 1 is an absolute temperature in tempu, and 2 is a difference in dropu. Any other
        ' method leaves data2 as it was.
        For i = 0 To LoadCurve.num - 1
            LoadCurve.data1(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(LoadCurve.data1(i), LoadCurve.retu), tmUnit)
            LoadCurve.atu(i) = tmUnit
            If LoadCurve.method = 0 Then
                LoadCurve.data2(i) = returnCCapUsingUnit(returntoWatt(LoadCurve.data2(i), LoadCurve.heatu), cpUnit)
            End If
            If LoadCurve.method = 1 Then
                LoadCurve.data2(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(LoadCurve.data2(i), LoadCurve.tempu), tmUnit)
            End If
            If LoadCurve.method = 2 Then
                ' Values in dropu go through the non-absolute Kelvin pair, while absolute
                ' temperatures use the Absolute pair.
                LoadCurve.data2(i) = returntempusingUnit(returntoKelvin(LoadCurve.data2(i), LoadCurve.dropu), tmUnit)
            End If
            LoadCurve.data3(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(LoadCurve.data3(i), LoadCurve.tempu), tmUnit)
            LoadCurve.data4(i) = returnCCapUsingUnit(returntoWatt(LoadCurve.data4(i), LoadCurve.heatu), cpUnit)
            LoadCurve.data5(i) = returntempusingUnit(returntoKelvin(LoadCurve.data5(i), LoadCurve.dropu), tmUnit)
            LoadCurve.hru(i) = cpUnit
            LoadCurve.stu(i) = tmUnit
            LoadCurve.tdu(i) = tmUnit
        Next
        ' The curve-level units are overwritten only after the loop, because every point reads
        ' retu, tempu, dropu and heatu as its source unit. Changing them inside the loop would
        ' convert later points from the wrong unit.
        LoadCurve.retu = tmUnit
        LoadCurve.tempu = tmUnit
        LoadCurve.dropu = tmUnit
        LoadCurve.heatu = cpUnit
    End Sub

    Public Sub SetPcurveforCracSpeci()
        'pcurve initializations
        CracSpeciModule.flowRate = returnFlowUsingUnit(returnFlowtoSi(CracSpeciModule.flowRate, CracSpeciModule.flowRateUnit), frUnit)
        CracSpeciModule.flowRateUnit = frUnit
        CracSpeciModule.tstat = returntempusingUnitAbsolute(returntokelvinAbsolute(CracSpeciModule.tstat, CracSpeciModule.tstatu), tmUnit)
        CracSpeciModule.tstatu = tmUnit
        Dim i As Integer
        For i = 0 To CracSpeciModule.num - 1
            CracSpeciModule.data1(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(CracSpeciModule.data1(i), CracSpeciModule.retu), tmUnit)
            CracSpeciModule.atu(i) = tmUnit
            If CracSpeciModule.method = 0 Then
                CracSpeciModule.data2(i) = Math.Round(returnCCapUsingUnit(returntoWatt(CracSpeciModule.data2(i), CracSpeciModule.heatu), cpUnit), 3)
            End If
            If CracSpeciModule.method = 1 Then
                CracSpeciModule.data2(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(CracSpeciModule.data2(i), CracSpeciModule.tempu), tmUnit)
            End If
            If CracSpeciModule.method = 2 Then
                CracSpeciModule.data2(i) = returntempusingUnit(returntoKelvin(CracSpeciModule.data2(i), CracSpeciModule.dropu), tmUnit)
            End If
            CracSpeciModule.data3(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(CracSpeciModule.data3(i), CracSpeciModule.tempu), tmUnit)
            CracSpeciModule.data4(i) = returnCCapUsingUnit(returntoWatt(CracSpeciModule.data4(i), CracSpeciModule.heatu), cpUnit)
            CracSpeciModule.data5(i) = returntempusingUnit(returntoKelvin(CracSpeciModule.data5(i), CracSpeciModule.dropu), tmUnit)
            ' CracDataModule's data3 to data5 are converted with CracSpeciModule's unit fields and
            ' its num, so those arrays must hold at least num entries. They must also share
            ' CracSpeciModule's units, which are only reset after the loop.
            CracDataModule.data3(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(CracDataModule.data3(i), CracSpeciModule.tempu), tmUnit)
            CracDataModule.data4(i) = returnCCapUsingUnit(returntoWatt(CracDataModule.data4(i), CracSpeciModule.heatu), cpUnit)
            CracDataModule.data5(i) = returntempusingUnit(returntoKelvin(CracDataModule.data5(i), CracSpeciModule.dropu), tmUnit)
            CracSpeciModule.hru(i) = cpUnit
            CracSpeciModule.stu(i) = tmUnit
            CracSpeciModule.tdu(i) = tmUnit
        Next
        CracSpeciModule.retu = tmUnit
        CracSpeciModule.tempu = tmUnit
        CracSpeciModule.dropu = tmUnit
        CracSpeciModule.heatu = cpUnit
    End Sub

    Public Sub SetPcurveforSupcool()
        'pcurve initializations
        SupCoolSpeciModule.supflowRate = returnFlowUsingUnit(returnFlowtoSi(SupCoolSpeciModule.supflowRate, SupCoolSpeciModule.supflowRateUnit), frUnit)
        SupCoolSpeciModule.supflowRateUnit = frUnit
        SupCoolSpeciModule.suptstat = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolSpeciModule.suptstat, SupCoolSpeciModule.suptstatu), tmUnit)
        SupCoolSpeciModule.suptstatu = tmUnit
        Dim i As Integer
        For i = 0 To SupCoolSpeciModule.supdatanum - 1
            SupCoolSpeciModule.supdata1(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolSpeciModule.supdata1(i), SupCoolSpeciModule.supretu), tmUnit)
            SupCoolSpeciModule.supatu(i) = tmUnit
            If SupCoolSpeciModule.supmethod = 0 Then
                SupCoolSpeciModule.supdata2(i) = Math.Round(returnCCapUsingUnit(returntoWatt(SupCoolSpeciModule.supdata2(i), SupCoolSpeciModule.supheatu), cpUnit), 3)
            End If
            If SupCoolSpeciModule.supmethod = 1 Then
                SupCoolSpeciModule.supdata2(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolSpeciModule.supdata2(i), SupCoolSpeciModule.suptempu), tmUnit)
            End If
            If SupCoolSpeciModule.supmethod = 2 Then
                SupCoolSpeciModule.supdata2(i) = returntempusingUnit(returntoKelvin(SupCoolSpeciModule.supdata2(i), SupCoolSpeciModule.supdropu), tmUnit)
            End If
            SupCoolSpeciModule.supdata3(i) = returntempusingUnitAbsolute(returntokelvinAbsolute(SupCoolSpeciModule.supdata3(i), SupCoolSpeciModule.suptempu), tmUnit)
            SupCoolSpeciModule.supdata4(i) = returnCCapUsingUnit(returntoWatt(SupCoolSpeciModule.supdata4(i), SupCoolSpeciModule.supheatu), cpUnit)
            SupCoolSpeciModule.supdata5(i) = returntempusingUnit(returntoKelvin(SupCoolSpeciModule.supdata5(i), SupCoolSpeciModule.supdropu), tmUnit)
            SupCoolSpeciModule.suphru(i) = cpUnit
            SupCoolSpeciModule.supstu(i) = tmUnit
            SupCoolSpeciModule.suptdu(i) = tmUnit
        Next
        SupCoolSpeciModule.supretu = tmUnit
        SupCoolSpeciModule.suptempu = tmUnit
        SupCoolSpeciModule.supdropu = tmUnit
        SupCoolSpeciModule.supheatu = cpUnit
    End Sub

    Public Sub CreateobjRoom(ByVal len As Double, ByVal wid As Double, ByVal clr As Color, ByVal name As String, ByVal text1 As String)
        Dim obj As GraphicObject
        Dim pen As New Pen(Color.Blue)
        pen.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor

        ' The window resolution is applied first so that the DesignSurface1 sizes read below are
        ' current.
        SetWindowResolution()
        'Find the maximum side of room and then calculate the graphic length accordingly
        ''This finds the max side between the length and width of the room
        '' to keep it independent of changing the visual basic form size this method is used.
        If len >= wid Then   'If length is greater than width then acoording to the form to find the convertgraph length means how many pixles for 1 meter.
            ' Sets the pixels per unit length so that the longer room side fills the surface
            ' height minus a 72-pixel margin. For example, with Height 672, len 30 and wid 20, the
            ' scale is 600 / 30 = 20.
            convertGraphLength = CType(DesignSurface1.Height - 72, Double) / len
        Else
            convertGraphLength = CType(DesignSurface1.Height - 72, Double) / wid
        End If
        ''Sets the LineWidth variable according to Zoom
        ''by default it is at normal view.
        If convertGraphLength > 12 Then
            If DesignSurface1.Zoom <= 20 And DesignSurface1.Zoom >= 1 Then
                line_width = 2 / (DesignSurface1.Zoom)
            End If
        Else
            If DesignSurface1.Zoom <= 20 And DesignSurface1.Zoom >= 1 Then
                line_width = 2 / (DesignSurface1.Zoom)
            End If
        End If
        ''Changes the length ang width according to the pixcles and converts to the pixcles
        len *= convertGraphLength
        wid *= convertGraphLength
        ''change for setting the pixcle position of the room by using the maxlength between height and width
        Dim X_len, Y_len As Double
        ' A room that is at least as long as it is wide is centred both ways; with Width 800 that
        ' gives X = 100 and Y = (672 - 400) / 2 = 136. A wider room is centred horizontally only,
        ' with its top fixed at 25 pixels.
        If len >= wid Then 'If length is greater than width then
            X_len = (DesignSurface1.Width - len) / 2
            Y_len = (DesignSurface1.Height - wid) / 2
            Origin_x = X_len 'the origin value which helps for constructing the graphic construction
            Origin_y = Y_len 'the origin value which helps for constructing the graphic construction
        Else
            X_len = 47 + (650 - len) / 2
            X_len = (DesignSurface1.Width - len) / 2
            Y_len = 25
            Origin_x = X_len  'the origin value which helps for constructing the graphic construction
            Origin_y = Y_len  'the origin value which helps for constructing the graphic construction
        End If
        Dim GRIDpen As New Pen(System.Drawing.Color.FromArgb(128, 0, 255, 0), 10)
        Dim room As RectangleGraphic
        room = New RectangleGraphic(X_len, Y_len, len, wid)
        pen.EndCap = System.Drawing.Drawing2D.LineCap.Triangle
        'x1, y1, x2, y2, lw, color
        'NOW CREATING THE ARROW AND TEXT GRAPHIC OBJECTS
        Dim arrow As LineGraphic
        ' The arrow and label colours are picked by comparing ARGB values, so only a black
        ' background gets GreenYellow; any other background gets Blue.
        If DesignSurface1.BackColor.ToArgb = Color.Black.ToArgb Then
            ' The horizontal arrow starts 35 pixels left of the room's corner and runs to 100
            ' pixels right of it, 20 pixels above the room.
            arrow = New LineGraphic(X_len - 35, Y_len - 20, X_len + 100, Y_len - 20, 1.5, Color.GreenYellow)
        Else
            arrow = New LineGraphic(X_len - 35, Y_len - 20, X_len + 100, Y_len - 20, 1.5, Color.Blue)
        End If

        arrowObject1 = arrow
        arrowObject1.Type = "GRID"
        arrowObject1.Name = "arrow1"
        DesignSurface1.drawingObjects.Add(arrowObject1)
        DesignSurface1.Validate()
        If DesignSurface1.BackColor.ToArgb = Color.Black.ToArgb Then
            ' The vertical arrow starts at the same point as the first and runs down to 100 pixels
            ' below the room's top edge.
            arrow = New LineGraphic(X_len - 35, Y_len - 20, X_len - 35, Y_len + 100, 1.5, Color.GreenYellow)
        Else
            arrow = New LineGraphic(X_len - 35, Y_len - 20, X_len - 35, Y_len + 100, 1.5, Color.Blue)
        End If
        arrowObject2 = arrow
        arrowObject2.Type = "GRID"
        arrowObject2.Name = "arrow2"
        DesignSurface1.drawingObjects.Add(arrowObject2)
        DesignSurface1.Validate()
        Dim font As System.Drawing.Font = New Font(System.Drawing.FontFamily.GenericMonospace, 12, Drawing.FontStyle.Bold)
        Dim txt As TextGraphic
        If DesignSurface1.BackColor.ToArgb = Color.Black.ToArgb Then
            ' text1 is appended after the fixed Length(X) caption, just right of the horizontal
            ' arrow's end.
            txt = New TextGraphic(CInt(X_len + 90), CInt(Y_len - 28), "> Length(X)    " + text1, font, Color.GreenYellow)
        Else
            txt = New TextGraphic(CInt(X_len + 90), CInt(Y_len - 28), "> Length(X)    " + text1, font, Color.Blue)
        End If

        textObject1 = txt
        textObject1.Type = "GRID"
        textObject1.Name = "text1"
        DesignSurface1.drawingObjects.Add(textObject1)
        DesignSurface1.Validate()

        If DesignSurface1.BackColor.ToArgb = Color.Black.ToArgb Then
            txt = New TextGraphic(CInt(X_len - 25), CInt(Y_len + 90), "> Width(Z)", font, Color.GreenYellow)
        Else
            txt = New TextGraphic(CInt(X_len - 25), CInt(Y_len + 90), "> Width(Z)", font, Color.Blue)
        End If
        textObject2 = txt
        textObject2.Type = "GRID"
        textObject2.Name = "text2"
        ' Rotating by 90 lays the Width(Z) label along the vertical arrow.
        textObject2.Rotation = 90
        DesignSurface1.drawingObjects.Add(textObject2)
        DesignSurface1.Validate()

        ''LineWidth according to zoom
        room.LineColor = Color.Green
        ' With line_width 0.5, the room outline is drawn 0.1 wide.
        room.LineWidth = line_width / 5
        room.Fill = True
        room.FillColor = clr

        obj = room
        ' Objectid is reset to 0 before the room is added, so the room is the first object the
        ' surface numbers.
        DesignSurface1.Objectid = 0
        DesignSurface1.drawingObjects.Add(obj)
        obj.Name = name
        obj.Type = "ROOM"
        ''Gets the objects lenght and width into the graphics path 
        ''Adds the Rectangle to the graphics path
        Pat.AddRectangle(New Drawing.Rectangle(CInt(X_len), CInt(Y_len), CInt(len), CInt(wid)))
        ' The room becomes both the selection and roomGraphicobject, and the surface is
        ' invalidated so that the room, arrows and labels are repainted together.
        DesignSurface1.SelectedObject = obj
        roomGraphicobject = obj
        DesignSurface1.Invalidate()
    End Sub

End Class
