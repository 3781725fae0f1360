' Resets the advanced post-processing settings kept in AdvPostProModule, and draws one named main
' duct on DesignSurface1. GenrateDuct finds the duct in ArrAllDuctInfo and places it relative to
' its first CRAC. If that CRAC reaches the room boundary, the duct is aligned to the CRAC's far
' edge instead. It then walks around the duct to build one polygon outline, where each sub-duct
' adds a four-point notch. Sub-ducts come from ArrangeSubDucts in two passes, side 1 before the
' far corners and side 0 after them, so the points follow the outline in order. Diffusers on the
' main duct and sub-ducts become separate filled rectangles, and the outline is stored back on the
' duct object and added to the surface after them.
Imports PriroLio.GraphicObjects
Imports Welvoro.RSFLib

Partial Public Class MainWindow
    Inherits Form


    'Procedure to default all values of Post Processing Advanced Tab
    Public Sub RestoreDefaultToAdvPostProPara()
        ' Range and auto settings go back to zero, DefaultTemprature to 1 and Pathlines to
        ' "Medium", so the advanced tab starts from a known state.
        AdvPostProModule.MinPressure = 0
        AdvPostProModule.MaxPressure = 0
        AdvPostProModule.MinTemprature = 0
        AdvPostProModule.MaxTemprature = 0
        AdvPostProModule.Temprature_Auto = 0
        AdvPostProModule.Pressure_Auto = 0
        AdvPostProModule.DefaultTemprature = 1
        AdvPostProModule.XDirection = 0
        AdvPostProModule.YDirection = 0
        AdvPostProModule.ZDirection = 0
        ' TempUnit is copied from the current tmUnit, so the default unit follows whatever unit is
        ' active when this is called.
        AdvPostProModule.TempUnit = tmUnit
        AdvPostProModule.Pathlines = "Medium"
    End Sub

   ''' <summary>
   ''' Builds the outline polygon and diffuser rectangles for the main duct named DuctName. Every
   ''' graphic added here gets Name = DuctName and Type "DUCT", so the pieces can be matched back to
   ''' this duct on DesignSurface1.
   ''' </summary>
   Public Sub GenrateDuct(ByVal DuctName As String)

        Dim FirstCrac As InlineCrackInfoVO = New InlineCrackInfoVO
        Dim LastCrac As InlineCrackInfoVO = New InlineCrackInfoVO
        Dim MainDuct As MainDuctVO = New MainDuctVO
        Dim SubDuct As SubDuctVO = New SubDuctVO
        ' arrsubduct is not created here, so it stays Nothing when the duct has no sub-ducts, and
        ' every sub-duct loop below is then skipped.
        Dim arrsubduct As ArrayList
        Dim diffuser As DiffuserVO = New DiffuserVO
        Dim obj_x, obj_y As Object
        Dim rectangle As Object
        Dim length, width, sublength, subwidth, temp_y, temp_x, margin, w1, l1 As Double
        Dim m1, n1, o1, p1 As Double
        Dim i, ic, ik, Count As Integer
        Dim temp_subduct As Double

        Try
            ' Linear search by name; on a match the duct and its first and last CRAC are taken and
            ' the search stops.
            For i = 0 To ArrAllDuctInfo.Count - 1
                MainDuct = ArrAllDuctInfo.Item(i)
                If MainDuct.Name = DuctName Then
                    MainDuct = ArrAllDuctInfo.Item(i)
                    FirstCrac = MainDuct.FirstCRAC
                    LastCrac = MainDuct.LasttCRAC
                    Exit For
                End If
            Next
            Dim polygon_point As Integer
            ' Four corner points plus four per sub-duct. For example, three sub-ducts give 4 + 3 *
            ' 4 = 16 points, indices 0 to 15. The loops below fill two corners, four points per
            ' side-1 sub-duct, two more corners, then four per side-0 sub-duct.
            If Not MainDuct.ArrSubDuct Is Nothing Then
                polygon_point = 4 + (MainDuct.ArrSubDuct.Count) * 4
            Else
                polygon_point = 4
            End If


            ' A VB array bound is the upper index, so polygon_point - 1 gives exactly
            ' polygon_point elements.
            Dim points(polygon_point - 1) As PointF

            margin = ((returntofeetindex(MainDuct.MainDuctWid, MainDuct.WidUnit) - returntofeetindex(diffuser.Width, diffuser.WidUnit)) / 2)
            ' Duct length and width are converted with returntofeetindex and scaled by
            ' convertGraphLength, so all later coordinates share that scale.
            length = returntofeetindex(MainDuct.MainDuctLen, MainDuct.LenUnit) * convertGraphLength
            width = returntofeetindex(MainDuct.MainDuctWid, MainDuct.WidUnit) * convertGraphLength

            ' "X" ducts run along x with their width along y. Any other direction is positioned
            ' here the Z way, with width along x and length along y.
            If MainDuct.Direction = "X" Then

                'To check extreme condition and set flag 

                If FileOpenFlag = 1 Then

                    ' The extreme check runs only when FileOpenFlag is 1. Otherwise ExtremeFlag
                    ' keeps its stored value, and nothing here ever resets it to 0.
                    Dim temp_extreme1, temp_extreme2
                    temp_extreme1 = System.Math.Round(returntofeetindex(Val(FirstCrac.StartZ), FirstCrac.UnitZ), 3)
                    temp_extreme2 = System.Math.Round(returntofeetindex(Val(FirstCrac.Width), FirstCrac.WUnit), 3)

                    ' Both terms are rounded to three decimals and their sum is compared exactly
                    ' with the room width. The flag is set when the first CRAC ends right at the
                    ' room's width.
                    If temp_extreme1 + temp_extreme2 = FirstCrac.RoomWid Then
                        MainDuct.ExtremeFlag = 1
                    End If

                End If

                ' Normal case: the duct's near edge lines up with the CRAC's start, and
                ' MainDuct.StartX sets its offset along the run.
                If MainDuct.ExtremeFlag = 0 Then
                    obj_x = Origin_x + (returntofeetindex(MainDuct.StartX, MainDuct.StartXUnit) * (convertGraphLength))
                    obj_y = Origin_y + (returntofeetindex(FirstCrac.StartZ, FirstCrac.UnitZ) * (convertGraphLength))
                Else
                    obj_x = Origin_x + (returntofeetindex(MainDuct.StartX, MainDuct.StartXUnit) * (convertGraphLength))
                    ' Extreme case: the duct is shifted back by the width difference so its far
                    ' edge meets the CRAC's far edge. For example, CRAC StartZ 10 and width 4 with
                    ' duct width 6 give temp = 2. The duct then starts at 8 and spans 8 to 14,
                    ' ending where the CRAC ends.
                    Dim temp As Object = returntofeetindex(MainDuct.MainDuctWid, MainDuct.WidUnit) - returntofeetindex(FirstCrac.Width, FirstCrac.WUnit)
                    obj_y = Origin_y + ((returntofeetindex(FirstCrac.StartZ, FirstCrac.UnitZ) - temp) * convertGraphLength)

                End If
            Else
                'To check extreme condition and set flag 

                If FileOpenFlag = 1 Then

                    Dim temp_extreme1, temp_extreme2
                    temp_extreme1 = System.Math.Round(returntofeetindex(Val(FirstCrac.StartX), FirstCrac.UnitX), 3)
                    temp_extreme2 = System.Math.Round(returntofeetindex(Val(FirstCrac.Length), FirstCrac.LUnit), 3)

                    ' Same test as for X ducts, but on the x axis: CRAC StartX plus its length
                    ' against the room length.
                    If temp_extreme1 + temp_extreme2 = FirstCrac.RoomLen Then
                        MainDuct.ExtremeFlag = 1
                    End If

                End If

                If MainDuct.ExtremeFlag = 0 Then
                    obj_x = Origin_x + (returntofeetindex(FirstCrac.StartX, FirstCrac.UnitX) * (convertGraphLength))
                    ' In both orientations MainDuct.StartX is the offset along the duct's run: x
                    ' for X ducts, y for Z ducts.
                    obj_y = Origin_y + (returntofeetindex(MainDuct.StartX, MainDuct.StartXUnit) * (convertGraphLength))
                Else

                    ' The CRAC's extent across a Z duct is its length, so the width difference
                    ' uses FirstCrac.Length here.
                    Dim temp As Object = returntofeetindex(MainDuct.MainDuctWid, MainDuct.WidUnit) - returntofeetindex(FirstCrac.Length, FirstCrac.LUnit)
                    obj_x = Origin_x + ((returntofeetindex(FirstCrac.StartX, FirstCrac.UnitX) - temp) * convertGraphLength)
                    obj_y = Origin_y + (returntofeetindex(MainDuct.StartX, MainDuct.StartXUnit) * (convertGraphLength))

                End If

            End If

            If MainDuct.Direction = "X" Then

                ' Corner 0 is the duct origin, and corner 1 is straight across the duct width at
                ' the far edge y + width.
                temp_x = obj_x
                temp_y = obj_y
                points(0).X = temp_x
                points(0).Y = temp_y

                w1 = temp_x
                l1 = temp_y + width
                points(1).X = w1
                points(1).Y = l1

                ' With no sub-ducts the outline is a plain rectangle. Otherwise corners 2 and 3
                ' are written later, after the side-1 notches, at the index j reached then.
                If MainDuct.ArrSubDuct Is Nothing Then

                    points(2).X = w1 + length
                    points(2).Y = l1

                    points(3).X = temp_x + length
                    points(3).Y = temp_y

                End If

                ' j is the next free slot in points. It starts after the two corners and advances
                ' by 4 per notch and by 2 for the far corners.
                Dim j As Integer = 2
                If Not MainDuct.ArrSubDuct Is Nothing Then

                    arrsubduct = ArrangeSubDucts(MainDuct, 1)
                End If

                If Not arrsubduct Is Nothing Then

                    For ic = 0 To arrsubduct.Count - 1

                        SubDuct = arrsubduct.Item(ic)
                        sublength = returntofeetindex(SubDuct.Length, SubDuct.LenUnit) * convertGraphLength
                        subwidth = returntofeetindex(SubDuct.Width, SubDuct.WidUnit) * convertGraphLength
                        ' margin is reused here as the sub-duct's offset from the duct start along
                        ' x, in graph units.
                        margin = returntofeetindex(SubDuct.StartX, SubDuct.StartXUnit) * convertGraphLength

                        Dim x1, x2, x3, x4, y1, y2, y3, y4 As Double

                        'Starting Point of Second Duct from edge of first sub-duct
                        x1 = w1 + margin
                        ' Each side-1 notch leaves the far edge at margin from the start, rises by
                        ' sublength, crosses subwidth and returns to the edge. The points run in
                        ' increasing x, which matches the outline's direction along this edge.
                        y1 = l1

                        'coordinate of new point of increasing length in Y direction
                        x2 = x1
                        y2 = y1 + sublength

                        'coordinate of new point of increasing width parellel to X direction
                        x3 = x1 + subwidth
                        y3 = y2

                        'coordinate of new point of decreasing length 
                        x4 = x1 + subwidth
                        y4 = y1

                        points(j).X = x1
                        points(j).Y = y1
                        points(j + 1).X = x2
                        points(j + 1).Y = y2
                        points(j + 2).X = x3
                        points(j + 2).Y = y3
                        points(j + 3).X = x4
                        points(j + 3).Y = y4

                        j = j + 4

                        ' Diffusers on this sub-duct are drawn as rectangles. Each one is centred
                        ' across the sub-duct's width, using the diffuser's length since it lies
                        ' crosswise.
                        For ik = 0 To SubDuct.ArrDiffOnSub.Count - 1
                            Dim diff_x, diff_y As Double
                            diffuser = SubDuct.ArrDiffOnSub.Item(ik)
                            Dim sub_startX As Double = returntofeetindex(diffuser.StartX, diffuser.XUnit)
                            Dim sub_length As Double = returntofeetindex(diffuser.Length, diffuser.LenUnit)
                            Dim sub_width As Double = returntofeetindex(diffuser.Width, diffuser.WidUnit)

                            ' For example, subwidth 20 with a 1-unit diffuser length and
                            ' convertGraphLength 10 gives (20 - 10) / 2 = 5 on each side.
                            temp_subduct = (subwidth - sub_length * convertGraphLength) / 2

                            ' For "+Z" the diffuser sits beyond the far edge at its StartX
                            ' distance. Otherwise it sits below the near edge by that distance.
                            If SubDuct.Direction = "+Z" Then
                                diff_x = obj_x + margin + temp_subduct
                                diff_y = (obj_y + width) + (sub_startX * convertGraphLength)
                            Else
                                diff_x = obj_x + margin + temp_subduct
                                diff_y = obj_y - (sub_startX * convertGraphLength)
                            End If

                            rectangle = New GraphicObjects.RectangleGraphic(diff_x, diff_y, sub_length * convertGraphLength, sub_width * convertGraphLength)
                            rectangle.Fill = True
                            rectangle.FillColor = Color.LightGreen
                            rectangle.LineWidth = line_width / 5
                            rectangle.LineColor = Color.DarkGreen
                            gObject = rectangle
                            gObject.Name = DuctName
                            gObject.Type = "DUCT"
                            ' Count is numbered from 3 by the diffuser's position within its own
                            ' list, so diffusers on different sub-ducts can share a value.
                            gObject.Count = 3 + ik
                            DesignSurface1.drawingObjects.Add(gObject)
                        Next

                    Next

                    ' Far-end corners: first on the far edge, then on the near edge, so the
                    ' outline turns and heads back along y = temp_y.
                    m1 = w1 + length
                    n1 = temp_x + length
                    o1 = l1
                    p1 = temp_y
                    points(j).X = m1
                    points(j).Y = o1

                    points(j + 1).X = n1
                    points(j + 1).Y = p1

                    j = j + 2
                    ' The side-0 list is fetched only inside this block, so it is drawn only when
                    ' ArrSubDuct is set.
                    arrsubduct = ArrangeSubDucts(MainDuct, 0)
                End If

                If Not arrsubduct Is Nothing Then

                    For ic = 0 To arrsubduct.Count - 1

                        SubDuct = arrsubduct.Item(ic)
                        sublength = returntofeetindex(SubDuct.Length, SubDuct.LenUnit) * convertGraphLength
                        subwidth = returntofeetindex(SubDuct.Width, SubDuct.WidUnit) * convertGraphLength
                        margin = returntofeetindex(SubDuct.StartX, SubDuct.StartXUnit) * convertGraphLength

                        Dim x1, x2, x3, x4, y1, y2, y3, y4 As Double

                        ' Side-0 notches hang below the near edge. They start at their larger x
                        ' (margin + subwidth) and finish at the smaller one, because the outline
                        ' now runs back toward the origin.
                        x1 = temp_x + (margin + subwidth)
                        y1 = p1

                        'coordinate of new point of increasing length in Y direction
                        x2 = x1
                        y2 = y1 - sublength

                        'coordinate of new point of increasing width parellel to X direction
                        x3 = x1 - subwidth
                        y3 = y2

                        'coordinate of new point of decreasing length 
                        x4 = x1 - subwidth
                        y4 = y1

                        points(j).X = x1
                        points(j).Y = y1
                        points(j + 1).X = x2
                        points(j + 1).Y = y2
                        points(j + 2).X = x3
                        points(j + 2).Y = y3
                        points(j + 3).X = x4
                        points(j + 3).Y = y4

                        j = j + 4

                        For ik = 0 To SubDuct.ArrDiffOnSub.Count - 1
                            Dim diff_x, diff_y As Double

                            diffuser = SubDuct.ArrDiffOnSub.Item(ik)
                            Dim sub_startX As Double = returntofeetindex(diffuser.StartX, diffuser.XUnit)
                            Dim sub_length As Double = returntofeetindex(diffuser.Length, diffuser.LenUnit)
                            Dim sub_width As Double = returntofeetindex(diffuser.Width, diffuser.WidUnit)

                            temp_subduct = (subwidth - sub_length * convertGraphLength) / 2

                            If SubDuct.Direction = "+Z" Then
                                diff_x = obj_x + margin + temp_subduct
                                diff_y = (obj_y + width) + (sub_startX * convertGraphLength)
                            Else
                                diff_x = obj_x + margin + temp_subduct
                                ' Unlike the side-1 pass, the non-"+Z" case also subtracts the
                                ' diffuser's scaled width from diff_y.
                                diff_y = obj_y - (sub_startX * convertGraphLength) - (sub_width * convertGraphLength)
                            End If

                            rectangle = New GraphicObjects.RectangleGraphic(diff_x, diff_y, sub_length * convertGraphLength, sub_width * convertGraphLength)
                            rectangle.Fill = True
                            rectangle.FillColor = Color.LightGreen
                            rectangle.LineWidth = line_width / 5
                            rectangle.LineColor = Color.DarkGreen
                            gObject = rectangle
                            gObject.Name = DuctName
                            gObject.Type = "DUCT"
                            gObject.Count = 3 + ik
                            DesignSurface1.drawingObjects.Add(gObject)
                        Next
                    Next
                End If
                ' Main-duct diffusers are placed at StartX along the run and centred across the
                ' duct width.
                If Not MainDuct.ArrDiffOnMain Is Nothing Then
                    For ic = 0 To MainDuct.ArrDiffOnMain.Count - 1
                        Dim temp_width As Double
                        Dim diff_x, diff_y As Double
                        diffuser = MainDuct.ArrDiffOnMain.Item(ic)

                        Dim diff_startX = returntofeetindex(diffuser.StartX, diffuser.XUnit)
                        Dim diff_length = returntofeetindex(diffuser.Length, diffuser.LenUnit)
                        Dim diff_width = returntofeetindex(diffuser.Width, diffuser.WidUnit)

                        ' For example, width 60 with a 2-unit diffuser width at scale 10 gives (60
                        ' - 20) / 2 = 20 on each side.
                        temp_width = (width - diff_width * convertGraphLength) / 2

                        diff_x = obj_x + (diff_startX * convertGraphLength)
                        diff_y = obj_y + temp_width

                        rectangle = New GraphicObjects.RectangleGraphic(diff_x, diff_y, diff_length * convertGraphLength, diff_width * convertGraphLength)
                        rectangle.Fill = True
                        rectangle.FillColor = Color.LightGreen
                        rectangle.LineWidth = line_width / 5
                        rectangle.LineColor = Color.DarkGreen
                        gObject = rectangle
                        gObject.Name = DuctName
                        gObject.Type = "DUCT"
                        gObject.Count = 3 + ic
                        DesignSurface1.drawingObjects.Add(gObject)
                    Next


                End If

            End If

            If MainDuct.Direction = "Z" Then

                ' For Z ducts the width lies along x, so corner 1 is across the duct at x + width
                ' on the same y.
                temp_x = obj_x
                temp_y = obj_y
                points(0).X = temp_x
                points(0).Y = temp_y


                w1 = temp_x + width
                l1 = temp_y 

                points(1).X = w1
                points(1).Y = l1
                ' As for X ducts, corners 2 and 3 are written here only when there are no
                ' sub-ducts.
                If MainDuct.ArrSubDuct Is Nothing Then

                    points(2).X = w1
                    points(2).Y = l1 + length

                    points(3).X = temp_x
                    points(3).Y = temp_y + length
                End If


                Dim j As Integer = 2
                If Not MainDuct.ArrSubDuct Is Nothing Then

                    ' ArrangeSubDucts is called for side 1 first, so its notches come before the
                    ' far corners in the point order.
                    arrsubduct = ArrangeSubDucts(MainDuct, 1)
                End If

                If Not arrsubduct Is Nothing Then

                    For ic = 0 To arrsubduct.Count - 1

                        SubDuct = arrsubduct.Item(ic)
                        sublength = returntofeetindex(SubDuct.Length, SubDuct.LenUnit) * convertGraphLength
                        subwidth = returntofeetindex(SubDuct.Width, SubDuct.WidUnit) * convertGraphLength
                        margin = returntofeetindex(SubDuct.StartX, SubDuct.StartXUnit) * convertGraphLength

                        Dim x1, x2, x3, x4, y1, y2, y3, y4 As Double

                        'Starting Point of Second Duct from edge of first sub-duct
                        x1 = w1
                        ' Side-1 notches leave the right edge x = w1 at margin along y, extend
                        ' sublength in +x, then span subwidth in +y.
                        y1 = l1 + margin

                        x2 = x1 + sublength
                        y2 = y1

                        x3 = x2
                        y3 = y2 + subwidth

                        'coordinate of new point of decreasing length 
                        x4 = x1
                        y4 = y1 + subwidth

                        points(j).X = x1
                        points(j).Y = y1
                        points(j + 1).X = x2
                        points(j + 1).Y = y2
                        points(j + 2).X = x3
                        points(j + 2).Y = y3
                        points(j + 3).X = x4
                        points(j + 3).Y = y4

                        j = j + 4


                        For ik = 0 To SubDuct.ArrDiffOnSub.Count - 1
                            Dim diff_x, diff_y As Double
                            diffuser = SubDuct.ArrDiffOnSub.Item(ik)
                            Dim sub_startX As Double = returntofeetindex(diffuser.StartX, diffuser.XUnit)
                            Dim sub_length As Double = returntofeetindex(diffuser.Length, diffuser.LenUnit)
                            Dim sub_width As Double = returntofeetindex(diffuser.Width, diffuser.WidUnit)

                            ' Diffusers are centred along y within the sub-duct's width and placed
                            ' beyond the right edge at their StartX distance.
                            temp_subduct = (subwidth - sub_width * convertGraphLength) / 2

                            diff_x = obj_x + width + (sub_startX * convertGraphLength)
                            diff_y = obj_y + margin + temp_subduct
                            rectangle = New GraphicObjects.RectangleGraphic(diff_x, diff_y, sub_length * convertGraphLength, sub_width * convertGraphLength)
                            rectangle.Fill = True
                            rectangle.FillColor = Color.LightGreen
                            rectangle.LineWidth = line_width / 5
                            rectangle.LineColor = Color.DarkGreen
                            gObject = rectangle
                            gObject.Name = DuctName
                            gObject.Type = "DUCT"
                            gObject.Count = 3 + ik
                            DesignSurface1.drawingObjects.Add(gObject)
                        Next

                    Next
                    ' Far-end corners at y + length, first on the right edge and then on the left.
                    ' Despite the names, m1 and o1 are x values and n1 and p1 are y values here.
                    m1 = w1
                    n1 = l1 + length

                    o1 = temp_x
                    p1 = temp_y + length
                    points(j).X = m1
                    points(j).Y = n1

                    points(j + 1).X = o1
                    points(j + 1).Y = p1

                    j = j + 2
                    ' The side-0 notches that follow are traced from the far end back toward the
                    ' origin.
                    arrsubduct = ArrangeSubDucts(MainDuct, 0)
                End If

                If Not arrsubduct Is Nothing Then
                    For ic = 0 To arrsubduct.Count - 1

                        SubDuct = arrsubduct.Item(ic)
                        sublength = returntofeetindex(SubDuct.Length, SubDuct.LenUnit) * convertGraphLength
                        subwidth = returntofeetindex(SubDuct.Width, SubDuct.WidUnit) * convertGraphLength
                        margin = returntofeetindex(SubDuct.StartX, SubDuct.StartXUnit) * convertGraphLength

                        Dim x1, x2, x3, x4, y1, y2, y3, y4 As Double

                        ' Side-0 notches stick out left of x = temp_x. They start at the larger y
                        ' (margin + subwidth) and end at the smaller, matching the return
                        ' direction.
                        x1 = o1
                        y1 = temp_y + margin + subwidth

                        x2 = x1 - sublength
                        y2 = y1

                        x3 = x2
                        y3 = y2 - subwidth

                        'coordinate of new point of decreasing length 
                        x4 = x1
                        y4 = y1 - subwidth

                        points(j).X = x1
                        points(j).Y = y1
                        points(j + 1).X = x2
                        points(j + 1).Y = y2
                        points(j + 2).X = x3
                        points(j + 2).Y = y3
                        points(j + 3).X = x4
                        points(j + 3).Y = y4

                        j = j + 4

                        For ik = 0 To SubDuct.ArrDiffOnSub.Count - 1
                            Dim diff_x, diff_y As Double
                            diffuser = SubDuct.ArrDiffOnSub.Item(ik)
                            Dim sub_startX As Double = returntofeetindex(diffuser.StartX, diffuser.XUnit)
                            Dim sub_length As Double = returntofeetindex(diffuser.Length, diffuser.LenUnit)
                            Dim sub_width As Double = returntofeetindex(diffuser.Width, diffuser.WidUnit)


                            temp_subduct = (subwidth - sub_width * convertGraphLength) / 2
                            ' Diffusers on this side sit left of the duct. diff_x also subtracts
                            ' the diffuser length, so the far side of the rectangle lies at its
                            ' StartX distance from the edge.
                            diff_x = obj_x - (sub_startX * convertGraphLength) - (sub_length * convertGraphLength)
                            diff_y = obj_y + margin + temp_subduct
                            rectangle = New GraphicObjects.RectangleGraphic(diff_x, diff_y, sub_length * convertGraphLength, sub_width * convertGraphLength)
                            rectangle.Fill = True
                            rectangle.FillColor = Color.LightGreen
                            ' This pass draws its diffusers with a black outline at a quarter of
                            ' line_width, and numbers Count from 55 rather than 3.
                            rectangle.LineWidth = line_width / 4
                            rectangle.LineColor = Color.Black
                            gObject = rectangle
                            gObject.Name = DuctName
                            gObject.Type = "DUCT"
                            gObject.Count = 55 + ik
                            DesignSurface1.drawingObjects.Add(gObject)
                        Next
                    Next
                End If

                If Not MainDuct.ArrDiffOnMain Is Nothing Then
                For ic = 0 To MainDuct.ArrDiffOnMain.Count - 1
                    Dim temp_width As Double
                    Dim diff_x, diff_y As Double
                    diffuser = MainDuct.ArrDiffOnMain.Item(ic)

                    Dim diff_startX = returntofeetindex(diffuser.StartX, diffuser.XUnit)
                    Dim diff_length = returntofeetindex(diffuser.Length, diffuser.LenUnit)
                    Dim diff_width = returntofeetindex(diffuser.Width, diffuser.WidUnit)

                    ' In a Z duct, a diffuser's length runs across the duct width, so centring
                    ' uses diff_length. For example, (60 - 20) / 2 = 20 for a 2-unit length at
                    ' scale 10.
                    temp_width = (width - diff_length * convertGraphLength) / 2

                    diff_x = obj_x + temp_width
                    diff_y = obj_y + (diff_startX * convertGraphLength)

                    rectangle = New GraphicObjects.RectangleGraphic(diff_x, diff_y, diff_length * convertGraphLength, diff_width * convertGraphLength)
                    rectangle.Fill = True
                    rectangle.FillColor = Color.LightGreen
                    rectangle.LineWidth = line_width / 4
                    rectangle.LineColor = Color.Black
                    gObject = rectangle
                    gObject.Name = DuctName
                    gObject.Type = "DUCT"
                    gObject.Count = 3 + ic
                    DesignSurface1.drawingObjects.Add(gObject)
                Next
                End If

            End If

            ' The points are copied into an ArrayList kept on MainDuct with PointCount, so the
            ' outline is stored with the duct as well as drawn.
            Dim temppoint As PointF, listpoints As ArrayList = New ArrayList()
            For Count = 0 To polygon_point - 1

                temppoint = New PointF()
                temppoint.X = points(Count).X
                temppoint.Y = points(Count).Y
                listpoints.Add(temppoint)

            Next

            MainDuct.Points = listpoints
            MainDuct.PointCount = polygon_point

            ' The outline gets a partly transparent fill (alpha 156 of 255), so diffuser
            ' rectangles added earlier to drawingObjects stay visible under it.
            Dim polyobject As New GraphicObjects.PolygonGraphic(Pens.SaddleBrown, points)
            polyobject.Fill = True
            polyobject.FillColor = Color.FromArgb(156, 70, 130, 180)
            polyobject.LineColor = Color.Salmon
            gObject = polyobject
            polyobject.LineWidth = line_width / 2
            gObject.polygon = True
            gObject.Count = 5 + ic
            gObject.Name = DuctName
            gObject.Type = "DUCT"
            DesignSurface1.drawingObjects.Add(gObject)
            ' Invalidate makes the surface repaint so the new objects appear.
            DesignSurface1.Invalidate()


        Catch ex As Exception
            ' Any failure is only shown in a message box. Graphics already added to drawingObjects
            ' before the error stay on the surface.
            MsgBox(ex.Message)
        End Try
    End Sub


End Class
