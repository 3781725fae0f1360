' Builds the drawing of air ducts from the duct data held on the form. GenrateDuctForCoolView
' turns one named main duct, its branch ducts and their diffusers into graphic objects on
' DesignSurface2. GenrateDuctAll clears duct graphics from DesignSurface1, redraws every duct
' through GenrateDuct and then links each crack object to the duct that lists it. Every length is
' brought to feet by returntofeetindex, scaled to drawing units by convertGraphLength and offset
' from Origin_x and Origin_y. The duct outline is one polygon: it walks one edge of the main duct,
' detours around each branch on that side, crosses the far end, and returns along the other edge
' around that side's branches. The methods share form state such as ArrAllDuctInfo, gObject,
' line_width, crackObject and crack_count, and every graphic is tagged with the duct name and Type
' "DUCT".
Imports System
Imports System.Drawing.Drawing2D
Imports Welvoro.CoolSim
Imports RSF = Welvoro.RSFLib
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Runtime.Serialization.Formatters

Imports System.Runtime.Serialization.Formatters.Soap
Imports System.IO.Directory
Imports System.Collections


Imports System.Windows.Forms
Imports System.Drawing
Imports System.Threading.Thread
Imports System.Media.SoundPlayer
Imports PriroLio.GraphicObjects
Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui
Imports PriroLio.ContourMap

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the main duct named DuctName on DesignSurface2. It first adds the diffuser rectangles
    ''' while walking the branches and the main duct, then adds one polygon for the outline, which
    ''' can only be built once every point is known. The outline is also stored back on the duct
    ''' object. Direction "X" lays the duct's length along X and its width along Y, and "Z" swaps
    ''' them. Only one of the two drawing blocks runs, chosen by an exact match on Direction.
    ''' </summary>
    Public Sub GenrateDuctForCoolView(ByVal DuctName As String)
        Dim objInlineCRACInfo As New InlineCrackInfoVO
        Dim objInlineEndCRACInfo As New InlineCrackInfoVO
        Dim objMainDuct As New MainDuctVO
        Dim objSubDuct As New SubDuctVO
        Dim ArrSubDuct As ArrayList
        Dim objDifonMainDuct As New DiffuserVO
        Dim diffRect As Object
        Dim MainDuctStartX As Object
        Dim MainDuctStartY As Object
        Dim Width As Double
        Dim ductLen As Double
        Dim ductWid As Double
        Dim sub_duct_strx As Double
        Dim sub_duct_stry As Double
        Dim sub_strt_strx As Double
        Dim sub_strt_stry As Double
        Dim sub_end_strx As Double
        Dim sub_end_stry As Double
        Dim empty_strtx As Double
        Dim empty_strty As Double
        Dim empty_px2 As Double
        Dim empty_py2 As Double
        Dim empty_px3 As Double
        Dim empty_py3 As Double
        Dim empty_px4 As Double
        Dim empty_py4 As Double
        Dim diffstrX As Double
        Dim DiffLen As Double
        Dim DiffWid As Double
        Dim gs_px3 As Double
        Dim gs_py3 As Double
        Dim main_duct_strx As Double
        Dim main_duct_stry As Double
        Dim main_duct_px1 As Double
        Dim main_duct_py1 As Double
        Dim m As Integer
        Dim n As Integer
        Dim J As Integer
        Dim RectPoints As PointF()
        Dim index As Integer
        Dim subDuctStrx As Double
        Dim extLen As Double
        Dim pointCount As Integer
        Try
            Dim i As Integer
            ' If no entry has this name, objMainDuct ends as the last entry of ArrAllDuctInfo and
            ' the two CRAC objects stay the empty ones created above. If ArrAllDuctInfo is empty,
            ' the new MainDuctVO is used.
            For n = 0 To ArrAllDuctInfo.Count - 1
                objMainDuct = ArrAllDuctInfo(n)
                If objMainDuct.Name = DuctName Then
                    objMainDuct = ArrAllDuctInfo(n)
                    objInlineCRACInfo = objMainDuct.FirstCRAC
                    objInlineEndCRACInfo = objMainDuct.LasttCRAC
                    Exit For
                End If
            Next
            ''Getting  co_ordinates

            If (Not objMainDuct.ArrSubDuct Is Nothing) Then

                ' The main duct gives four corners and each branch adds four detour points, so one
                ' branch gives 8 points and three give 16. The filling through index matches this
                ' count only when the two ArrangeSubDucts calls together return each branch
                ' exactly once.
                pointCount = 4 + (objMainDuct.ArrSubDuct.Count * 4)
            Else
                pointCount = 4
            End If
            ' VB takes the upper index here, so 8 points need indices 0 to 7.
            ReDim RectPoints(pointCount - 1)

            extLen = (returntofeetindex(objMainDuct.MainDuctWid, objMainDuct.WidUnit) - returntofeetindex(objDifonMainDuct.Width, objDifonMainDuct.WidUnit)) / 2

            ' Every length goes through the same two steps: returntofeetindex turns the value and
            ' its unit into feet, then convertGraphLength scales feet to drawing units. With a
            ' factor of 10, a 12 ft duct becomes 120 units long.
            ductLen = returntofeetindex(objMainDuct.MainDuctLen, objMainDuct.LenUnit) * convertGraphLength

            ductWid = returntofeetindex(objMainDuct.MainDuctWid, objMainDuct.WidUnit) * convertGraphLength


            ' Now start the  x and  y coordinate of rectangle
            If objMainDuct.Direction = "X" Then
                ' An X duct takes its own StartX along X and the first CRAC's StartZ along Y. Any
                ' other Direction, including "Z", takes the Else branch: the CRAC's StartX for X
                ' and the duct's StartX for Y.
                MainDuctStartX = Origin_x + (returntofeetindex(objMainDuct.StartX, objMainDuct.StartXUnit) * convertGraphLength)
                MainDuctStartY = Origin_y + (returntofeetindex(objInlineCRACInfo.StartZ, objInlineCRACInfo.UnitZ) * convertGraphLength)
            Else

                MainDuctStartX = Origin_x + (returntofeetindex(objInlineCRACInfo.StartX, objInlineCRACInfo.UnitX) * convertGraphLength)
                MainDuctStartY = Origin_y + (returntofeetindex(objMainDuct.StartX, objMainDuct.StartXUnit) * convertGraphLength)
            End If
            If objMainDuct.Direction = "X" Then

                main_duct_strx = MainDuctStartX
                main_duct_stry = MainDuctStartY
                main_duct_px1 = main_duct_strx
                ' In X the first outline edge runs across the width, from main_duct_stry to
                ' main_duct_py1, which is the edge where the side-1 branches attach.
                main_duct_py1 = main_duct_stry + ductWid
                '### Added during coding of coolsim ###
                If (objMainDuct.ArrSubDuct Is Nothing) Then
                    ' Without branches the four corners form the full rectangle, in the order
                    ' start, across the width, along the length, and back. A start of (100,50)
                    ' with width 20 and length 120 gives (100,50),(100,70),(220,70),(220,50).
                    RectPoints(0).X = main_duct_strx
                    RectPoints(0).Y = main_duct_stry
                    RectPoints(1).X = main_duct_px1
                    RectPoints(1).Y = main_duct_py1
                    RectPoints(2).X = main_duct_px1 + ductLen
                    RectPoints(2).Y = main_duct_py1
                    RectPoints(3).X = main_duct_strx + ductLen
                    RectPoints(3).Y = main_duct_stry
                Else
                    ' With branches only the two start corners are set here. The far corners are
                    ' written after the side-1 branches, so the polygon walks around each branch
                    ' in order.
                    RectPoints(0).X = main_duct_strx
                    RectPoints(0).Y = main_duct_stry
                    RectPoints(1).X = main_duct_px1
                    RectPoints(1).Y = main_duct_py1
                End If
                ' index is the next free slot in RectPoints. It advances by 4 for each branch and
                ' by 2 for the far end.
                index = 2

                If Not (objMainDuct.ArrSubDuct Is Nothing) Then
                    ' ArrangeSubDucts with 1 returns the branches for the edge at main_duct_py1,
                    ' and with 0, further down, those for the opposite edge. ArrSubDuct stays
                    ' Nothing when the duct has no branch list, and then both branch loops are
                    ' skipped.
                    ArrSubDuct = ArrangeSubDucts(objMainDuct, 1)
                End If

                If (Not ArrSubDuct Is Nothing) Then
                    For J = 0 To ArrSubDuct.Count - 1
                        objSubDuct = ArrSubDuct(J)
                        ' sub_end_strx holds the branch Length, its extent away from the main
                        ' duct. sub_end_stry holds its Width, its extent along the main duct. The
                        ' names do not follow the axes.
                        sub_end_strx = (returntofeetindex(objSubDuct.Length, objSubDuct.LenUnit)) * convertGraphLength
                        sub_end_stry = (returntofeetindex(objSubDuct.Width, objSubDuct.WidUnit)) * convertGraphLength
                        subDuctStrx = returntofeetindex(objSubDuct.StartX, objSubDuct.StartXUnit) * convertGraphLength
                        ' Each detour leaves the main edge at the branch start, goes out by the
                        ' branch length, across by its width, and back to the edge. Start
                        ' (100,50), ductWid 20, branch StartX 30, length 40 and width 10 give
                        ' (130,70),(130,110),(140,110),(140,70). The branches must come in
                        ' increasing StartX order, or the edge walk crosses itself.
                        empty_strtx = main_duct_px1 + subDuctStrx
                        empty_strty = main_duct_py1
                        empty_px2 = empty_strtx
                        empty_py2 = empty_strty + sub_end_strx
                        empty_px3 = empty_strtx + sub_end_stry
                        empty_py3 = empty_py2
                        empty_px4 = empty_px3
                        empty_py4 = empty_strty
                        RectPoints(index).X = empty_strtx
                        RectPoints(index).Y = empty_strty
                        RectPoints(index + 1).X = empty_px2
                        RectPoints(index + 1).Y = empty_py2
                        RectPoints(index + 2).X = empty_px3
                        RectPoints(index + 2).Y = empty_py3
                        RectPoints(index + 3).X = empty_px4
                        RectPoints(index + 3).Y = empty_py4
                        index = index + 4
                        ''  For Diffuser
                        For m = 0 To objSubDuct.ArrDiffOnSub.Count - 1

                            ' objDifonMainDuct is reused for this branch's diffusers. The values
                            ' read from it stay in feet until they are multiplied by
                            ' convertGraphLength below.
                            objDifonMainDuct = objSubDuct.ArrDiffOnSub(m)
                            diffstrX = returntofeetindex(objDifonMainDuct.StartX, objDifonMainDuct.XUnit)
                            DiffLen = returntofeetindex(objDifonMainDuct.Length, objDifonMainDuct.LenUnit)
                            DiffWid = returntofeetindex(objDifonMainDuct.Width, objDifonMainDuct.WidUnit)
                            ' Width is the margin that centres the diffuser across the branch
                            ' width. A branch 10 units wide with a diffuser 6 units long leaves 2
                            ' units on each side. On a branch, the diffuser's Length lies along
                            ' the main duct.
                            Width = (sub_end_stry - (DiffLen * convertGraphLength)) / 2

                            ' A "+Z" branch places the diffuser beyond the main duct's far edge,
                            ' diffstrX from that edge. Any other direction measures diffstrX from
                            ' the start edge toward smaller Y.
                            If objSubDuct.Direction = "+Z" Then
                                gs_px3 = MainDuctStartX + subDuctStrx + Width
                                gs_py3 = (MainDuctStartY + ductWid) + (diffstrX * convertGraphLength)
                            Else
                                gs_px3 = MainDuctStartX + subDuctStrx + Width
                                gs_py3 = (MainDuctStartY) - (diffstrX * convertGraphLength)
                            End If
                            ' The rectangle gets the computed corner together with the diffuser's
                            ' scaled length and width. It is filled light green with a dark green
                            ' border one fifth of line_width.
                            diffRect = New RectangleGraphic(gs_px3, gs_py3, DiffLen * convertGraphLength, DiffWid * convertGraphLength)
                            diffRect.Fill = True

                            diffRect.FillColor = Color.LightGreen
                            diffRect.LineWidth = line_width / 5
                            diffRect.LineColor = Color.DarkGreen
                            ' gObject is the shared form field. The duct name and the Type "DUCT"
                            ' let code that scans drawingObjects find the graphics that belong to
                            ' this duct.
                            gObject = diffRect
                            gObject.Name = DuctName
                            gObject.Type = "DUCT"

                            ' Count is 3 plus the diffuser's position within its own branch, so
                            ' diffusers on different branches can share the same value.
                            gObject.Count = 3 + m
                            DesignSurface2.drawingObjects.Add(gObject)
                        Next
                    Next

                    ' to draw  the Final point of  total subduct Rect of main duct

                    sub_strt_strx = main_duct_px1 + ductLen
                    ' After the side-1 branches the outline crosses the far end. It sets the
                    ' corner on the branch side first and then the one on the start side, so the
                    ' walk can come back along the opposite edge.
                    sub_strt_stry = main_duct_py1
                    sub_duct_strx = main_duct_strx + ductLen
                    sub_duct_stry = main_duct_stry
                    RectPoints(index).X = sub_strt_strx
                    RectPoints(index).Y = sub_strt_stry
                    RectPoints(index + 1).X = sub_duct_strx
                    RectPoints(index + 1).Y = sub_duct_stry
                    index = index + 2

                    ' The side-0 list is fetched only inside this block. The opposite side is
                    ' therefore drawn only when the side-1 list was not Nothing.
                    ArrSubDuct = ArrangeSubDucts(objMainDuct, 0)
                End If

                If (Not ArrSubDuct Is Nothing) Then
                    For J = 0 To ArrSubDuct.Count - 1
                        objSubDuct = ArrSubDuct(J)
                        sub_end_strx = (returntofeetindex(objSubDuct.Length, objSubDuct.LenUnit)) * convertGraphLength
                        sub_end_stry = (returntofeetindex(objSubDuct.Width, objSubDuct.WidUnit)) * convertGraphLength
                        subDuctStrx = returntofeetindex(objSubDuct.StartX, objSubDuct.StartXUnit) * convertGraphLength
                        ' On the way back, each detour starts at the branch edge farther from the
                        ' duct start. Start (100,50), branch StartX 30, width 10 and length 40
                        ' give (140,50),(140,10),(130,10),(130,50). On this side the branches must
                        ' come in decreasing StartX order.
                        empty_strtx = main_duct_strx + ((subDuctStrx + sub_end_stry))
                        empty_strty = sub_duct_stry
                        empty_px2 = empty_strtx
                        ' Side-0 branches extend toward smaller Y, away from the start edge.
                        empty_py2 = empty_strty - sub_end_strx
                        empty_px3 = empty_strtx - sub_end_stry
                        empty_py3 = empty_py2
                        empty_px4 = empty_px3
                        empty_py4 = empty_strty
                        RectPoints(index).X = empty_strtx
                        RectPoints(index).Y = empty_strty
                        RectPoints(index + 1).X = empty_px2
                        RectPoints(index + 1).Y = empty_py2
                        RectPoints(index + 2).X = empty_px3
                        RectPoints(index + 2).Y = empty_py3
                        RectPoints(index + 3).X = empty_px4
                        RectPoints(index + 3).Y = empty_py4
                        index = index + 4

                        'Now DRawing Diffuser on Sub Duct
                        For m = 0 To objSubDuct.ArrDiffOnSub.Count - 1

                            objDifonMainDuct = objSubDuct.ArrDiffOnSub(m)
                            diffstrX = returntofeetindex(objDifonMainDuct.StartX, objDifonMainDuct.XUnit)
                            DiffLen = returntofeetindex(objDifonMainDuct.Length, objDifonMainDuct.LenUnit)
                            DiffWid = returntofeetindex(objDifonMainDuct.Width, objDifonMainDuct.WidUnit)
                            Width = (sub_end_stry - (DiffLen * convertGraphLength)) / 2

                            If objSubDuct.Direction = "+Z" Then
                                gs_px3 = (MainDuctStartX + subDuctStrx + Width)
                                gs_py3 = (MainDuctStartY + ductWid) + (diffstrX * convertGraphLength)
                            Else
                                gs_px3 = MainDuctStartX + subDuctStrx + Width
                                ' For a branch not marked "+Z", the rectangle is also shifted by
                                ' its own scaled width. It then ends diffstrX short of the start
                                ' edge and extends away from the duct.
                                gs_py3 = MainDuctStartY - (diffstrX * convertGraphLength) - (DiffWid * convertGraphLength)
                            End If
                            diffRect = New RectangleGraphic(gs_px3, gs_py3, DiffLen * convertGraphLength, DiffWid * convertGraphLength)
                            diffRect.Fill = True

                            diffRect.FillColor = Color.LightGreen
                            diffRect.LineWidth = line_width / 5
                            diffRect.LineColor = Color.DarkGreen
                            gObject = diffRect
                            gObject.Name = DuctName
                            gObject.Type = "DUCT"

                            gObject.Count = 3 + m
                            DesignSurface2.drawingObjects.Add(gObject)
                        Next
                    Next
                End If

                ''Lets draw here Diffuser because there is no such
                If Not (objMainDuct.ArrDiffOnMain Is Nothing) Then
                    ' These diffusers sit on the main duct itself. Count is again 3 plus the
                    ' position, so it can repeat values used by branch diffusers.
                    For J = 0 To objMainDuct.ArrDiffOnMain.Count - 1
                        objDifonMainDuct = objMainDuct.ArrDiffOnMain(J)
                        diffstrX = returntofeetindex(objDifonMainDuct.StartX, objDifonMainDuct.XUnit)
                        DiffLen = returntofeetindex(objDifonMainDuct.Length, objDifonMainDuct.LenUnit)
                        DiffWid = returntofeetindex(objDifonMainDuct.Width, objDifonMainDuct.WidUnit)
                        ' Here the diffuser's Width lies across the duct and is centred. With
                        ' ductWid 20 and a scaled diffuser width of 10, it sits 5 units in from
                        ' the start edge. Its Length runs along the duct, starting at diffstrX.
                        Width = (ductWid - (DiffWid * convertGraphLength)) / 2

                        gs_px3 = MainDuctStartX + diffstrX * convertGraphLength
                        gs_py3 = MainDuctStartY + Width

                        diffRect = New RectangleGraphic(gs_px3, gs_py3, DiffLen * convertGraphLength, DiffWid * convertGraphLength)
                        diffRect.Fill = True

                        diffRect.FillColor = Color.LightGreen
                        diffRect.LineWidth = line_width / 5
                        diffRect.LineColor = Color.DarkGreen
                        gObject = diffRect
                        gObject.Name = DuctName
                        gObject.Type = "DUCT"
                        gObject.Count = 3 + J
                        DesignSurface2.drawingObjects.Add(gObject)
                    Next
                End If

            End If


            ''' For Z direction
            If objMainDuct.Direction = "Z" Then

                ' In Z the width runs along X and the length along Y. The first edge therefore
                ' goes across the width to main_duct_px1, the edge where side-1 branches attach.
                main_duct_strx = MainDuctStartX
                main_duct_stry = MainDuctStartY

                main_duct_px1 = main_duct_strx + ductWid
                main_duct_py1 = main_duct_stry
                ' Without branches the order is start, across the width, along the length, and
                ' back. A start of (100,50) with width 20 and length 120 gives
                ' (100,50),(120,50),(120,170),(100,170).
                If (objMainDuct.ArrSubDuct Is Nothing) Then
                    RectPoints(0).X = main_duct_strx
                    RectPoints(0).Y = main_duct_stry
                    RectPoints(1).X = main_duct_px1
                    RectPoints(1).Y = main_duct_py1
                    RectPoints(2).X = main_duct_px1
                    RectPoints(2).Y = main_duct_py1 + ductLen
                    RectPoints(3).X = main_duct_strx
                    RectPoints(3).Y = main_duct_stry + ductLen
                Else
                    RectPoints(0).X = main_duct_strx
                    RectPoints(0).Y = main_duct_stry
                    RectPoints(1).X = main_duct_px1
                    RectPoints(1).Y = main_duct_py1
                End If
                index = 2

                If (Not objMainDuct.ArrSubDuct Is Nothing) Then
                    ArrSubDuct = ArrangeSubDucts(objMainDuct, 1)
                End If

                If (Not ArrSubDuct Is Nothing) Then
                    For J = 0 To ArrSubDuct.Count - 1
                        objSubDuct = ArrSubDuct(J)
                        sub_end_strx = (returntofeetindex(objSubDuct.Length, objSubDuct.LenUnit)) * convertGraphLength
                        sub_end_stry = (returntofeetindex(objSubDuct.Width, objSubDuct.WidUnit)) * convertGraphLength
                        subDuctStrx = returntofeetindex(objSubDuct.StartX, objSubDuct.StartXUnit) * convertGraphLength
                        ' In Z, side-1 detours go outward along X from the edge at main_duct_px1.
                        ' Start (100,50), ductWid 20, branch StartX 30, length 40 and width 10
                        ' give (120,80),(160,80),(160,90),(120,90).
                        empty_strtx = main_duct_px1
                        empty_strty = main_duct_py1 + subDuctStrx
                        empty_px2 = empty_strtx + sub_end_strx
                        empty_py2 = empty_strty
                        empty_px3 = empty_px2
                        empty_py3 = empty_strty + sub_end_stry
                        empty_px4 = empty_strtx
                        empty_py4 = empty_py3

                        RectPoints(index).X = empty_strtx
                        RectPoints(index).Y = empty_strty
                        RectPoints(index + 1).X = empty_px2
                        RectPoints(index + 1).Y = empty_py2
                        RectPoints(index + 2).X = empty_px3
                        RectPoints(index + 2).Y = empty_py3
                        RectPoints(index + 3).X = empty_px4
                        RectPoints(index + 3).Y = empty_py4
                        index = index + 4
                        ''    ''drawing DIFFUSER 

                        For m = 0 To objSubDuct.ArrDiffOnSub.Count - 1

                            objDifonMainDuct = objSubDuct.ArrDiffOnSub(m)
                            diffstrX = returntofeetindex(objDifonMainDuct.StartX, objDifonMainDuct.XUnit)
                            DiffLen = returntofeetindex(objDifonMainDuct.Length, objDifonMainDuct.LenUnit)
                            DiffWid = returntofeetindex(objDifonMainDuct.Width, objDifonMainDuct.WidUnit)


                            ' In Z the diffuser's Width lies along the main duct and is centred in
                            ' the branch width. Its Length runs outward, starting diffstrX beyond
                            ' the duct edge.
                            Width = (sub_end_stry - (DiffWid * convertGraphLength)) / 2

                            gs_px3 = (MainDuctStartX + ductWid + (diffstrX * convertGraphLength))
                            gs_py3 = (MainDuctStartY + subDuctStrx) + Width

                            diffRect = New RectangleGraphic(gs_px3, gs_py3, DiffLen * convertGraphLength, DiffWid * convertGraphLength)
                            diffRect.Fill = True

                            diffRect.FillColor = Color.LightGreen
                            diffRect.LineWidth = line_width / 5
                            diffRect.LineColor = Color.DarkGreen
                            gObject = diffRect
                            gObject.Name = DuctName
                            gObject.Type = "DUCT"

                            gObject.Count = 3 + m
                            DesignSurface2.drawingObjects.Add(gObject)
                        Next
                    Next
                    'to draw the Final point of  total subduct Rect of main duct
                    sub_strt_strx = main_duct_px1
                    ' The far-end corners in Z are set first on the branch side at main_duct_px1,
                    ' then on the start side. Both lie one ductLen past the start.
                    sub_strt_stry = main_duct_py1 + ductLen
                    sub_duct_strx = main_duct_strx
                    sub_duct_stry = main_duct_stry + ductLen

                    RectPoints(index).X = sub_strt_strx
                    RectPoints(index).Y = sub_strt_stry
                    RectPoints(index + 1).X = sub_duct_strx
                    RectPoints(index + 1).Y = sub_duct_stry

                    index = index + 2

                    ArrSubDuct = ArrangeSubDucts(objMainDuct, 0)
                End If
                If (Not ArrSubDuct Is Nothing) Then
                    For J = 0 To ArrSubDuct.Count - 1
                        objSubDuct = ArrSubDuct(J)
                        sub_end_strx = (returntofeetindex(objSubDuct.Length, objSubDuct.LenUnit)) * convertGraphLength
                        sub_end_stry = (returntofeetindex(objSubDuct.Width, objSubDuct.WidUnit)) * convertGraphLength
                        subDuctStrx = returntofeetindex(objSubDuct.StartX, objSubDuct.StartXUnit) * convertGraphLength
                        ' Side-0 detours in Z leave the start edge toward smaller X, beginning at
                        ' the branch end farther from the duct start. Start (100,50), StartX 30,
                        ' width 10 and length 40 give (100,90),(60,90),(60,80),(100,80).
                        empty_strtx = sub_duct_strx
                        empty_strty = main_duct_stry + subDuctStrx + sub_end_stry

                        empty_px2 = empty_strtx - sub_end_strx
                        empty_py2 = empty_strty
                        empty_px3 = empty_px2
                        empty_py3 = empty_strty - sub_end_stry
                        empty_px4 = empty_strtx
                        empty_py4 = empty_strty - sub_end_stry

                        RectPoints(index).X = empty_strtx
                        RectPoints(index).Y = empty_strty
                        RectPoints(index + 1).X = empty_px2
                        RectPoints(index + 1).Y = empty_py2
                        RectPoints(index + 2).X = empty_px3
                        RectPoints(index + 2).Y = empty_py3
                        RectPoints(index + 3).X = empty_px4
                        RectPoints(index + 3).Y = empty_py4
                        index = index + 4
                        ''    ''drawing DIFFUSER 

                        For m = 0 To objSubDuct.ArrDiffOnSub.Count - 1

                            objDifonMainDuct = objSubDuct.ArrDiffOnSub(m)
                            diffstrX = returntofeetindex(objDifonMainDuct.StartX, objDifonMainDuct.XUnit)
                            DiffLen = returntofeetindex(objDifonMainDuct.Length, objDifonMainDuct.LenUnit)
                            DiffWid = returntofeetindex(objDifonMainDuct.Width, objDifonMainDuct.WidUnit)


                            Width = (sub_end_stry - (DiffWid * convertGraphLength)) / 2

                            ' Subtracting the scaled length too makes the rectangle end diffstrX
                            ' short of the start edge and extend away from the duct.
                            gs_px3 = MainDuctStartX - (diffstrX * convertGraphLength) - (DiffLen * convertGraphLength)
                            gs_py3 = (MainDuctStartY + subDuctStrx) + Width

                            diffRect = New RectangleGraphic(gs_px3, gs_py3, DiffLen * convertGraphLength, DiffWid * convertGraphLength)
                            diffRect.Fill = True

                            diffRect.FillColor = Color.LightGreen
                            ' These diffusers get a black border one quarter of line_width and
                            ' Count values from 55. The diffusers on the other side use a green
                            ' border and Count values from 3.
                            diffRect.LineWidth = line_width / 4
                            diffRect.LineColor = Color.Black
                            gObject = diffRect
                            gObject.Name = DuctName
                            gObject.Type = "DUCT"

                            gObject.Count = 55 + m
                            DesignSurface2.drawingObjects.Add(gObject)
                        Next
                    Next
                End If

                ''Lets draw here Diffuser because there is no such
                If Not (objMainDuct.ArrDiffOnMain Is Nothing) Then
                For J = 0 To objMainDuct.ArrDiffOnMain.Count - 1
                    objDifonMainDuct = objMainDuct.ArrDiffOnMain(J)
                    diffstrX = returntofeetindex(objDifonMainDuct.StartX, objDifonMainDuct.XUnit)
                    DiffLen = returntofeetindex(objDifonMainDuct.Length, objDifonMainDuct.LenUnit)
                    DiffWid = returntofeetindex(objDifonMainDuct.Width, objDifonMainDuct.WidUnit)


                    ' Main-duct diffusers in Z are centred across the width by their Length, which
                    ' lies along X here. They sit diffstrX along Y from the start.
                    Width = (ductWid - (DiffLen * convertGraphLength)) / 2

                    gs_px3 = MainDuctStartX + Width
                    gs_py3 = MainDuctStartY + (diffstrX * convertGraphLength)

                    diffRect = New RectangleGraphic(gs_px3, gs_py3, DiffLen * convertGraphLength, DiffWid * convertGraphLength)
                    diffRect.Fill = True

                    diffRect.FillColor = Color.LightGreen
                    diffRect.LineWidth = line_width / 4
                    diffRect.LineColor = Color.Black
                    gObject = diffRect
                    gObject.Name = DuctName
                    gObject.Type = "DUCT"
                    gObject.Count = 3 + J
                    DesignSurface2.drawingObjects.Add(gObject)
                Next
                End If
            End If

            ' The outline is copied into an ArrayList of PointF and stored on the duct object, so
            ' the duct keeps the same points the polygon draws. If Direction is neither "X" nor
            ' "Z", nothing above fills RectPoints and every point is (0,0).
            Dim ptslist As New ArrayList
            For i = 0 To pointCount - 1
                Dim mypt As New PointF
                mypt.X = RectPoints(i).X
                mypt.Y = RectPoints(i).Y
                ptslist.Add(mypt)
            Next
            objMainDuct.Points = ptslist
            objMainDuct.PointCount = pointCount
            Dim polygonGraphic As PolygonGraphic
            ' The polygon is added after all the diffusers, so it is the last of this duct's
            ' graphics in drawingObjects.
            polygonGraphic = New PolygonGraphic(Pens.SaddleBrown, RectPoints)
            polygonGraphic.Fill = True
            ' An alpha of 10 * 15 + 6 = 156 out of 255 makes the fill partly transparent.
            polygonGraphic.FillColor = Color.FromArgb(10 * 15 + 6, 70, 130, 180)
            polygonGraphic.LineColor = Color.Salmon

            gObject = polygonGraphic
            polygonGraphic.LineWidth = line_width / 2
            gObject.polygon = True

            ' J holds whatever value the last For J loop left. After a loop completes, VB leaves J
            ' at that loop's Count, so two main-duct diffusers give Count 7. If no loop ran, J is
            ' 0 and Count is 5.
            gObject.Count = 5 + J
            gObject.Name = DuctName
            gObject.Type = "DUCT"

            DesignSurface2.drawingObjects.Add(gObject)
            ' Invalidate asks the surface to repaint so the new objects appear.
            DesignSurface2.Invalidate()

        Catch ex As Exception
            ' Any exception stops the drawing and shows a message box. Graphics already added to
            ' DesignSurface2 stay there, and the duct's Points are left unchanged.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Clears the duct graphics from DesignSurface1 and redraws every duct in ArrAllDuctInfo
    ''' through GenrateDuct. It then rebuilds the link from each crack object to the duct that lists
    ''' it.
    ''' </summary>
    Public Sub GenrateDuctAll()
        Try
            Dim i, J As Integer
            ' The loop bound is fixed when the loop starts, and entries may be Nothing, hence the
            ' check. The same pass runs three times. If DeleteObject removes entries from the
            ' list, one pass can step over an object that slides into a freed slot, and the later
            ' passes pick such objects up.
            For i = 0 To DesignSurface1.drawingObjects.Count - 1
                gObject = DesignSurface1.drawingObjects(i)
                If gObject IsNot Nothing Then
                    If gObject.Type = "DUCT" Then
                        DesignSurface1.DeleteObject(gObject)
                    End If
                End If
            Next
            For i = 0 To DesignSurface1.drawingObjects.Count - 1
                gObject = DesignSurface1.drawingObjects(i)
                If gObject IsNot Nothing Then
                    If gObject.Type = "DUCT" Then
                        DesignSurface1.DeleteObject(gObject)
                    End If
                End If
            Next

            For i = 0 To DesignSurface1.drawingObjects.Count - 1
                gObject = DesignSurface1.drawingObjects(i)
                If gObject IsNot Nothing Then
                    If gObject.Type = "DUCT" Then
                        DesignSurface1.DeleteObject(gObject)
                    End If
                End If
            Next

            Dim ArrAllInlineInCrack As New ArrayList
            Dim arrAllDuctsName As New ArrayList
            Dim objMainDuct As MainDuctVO
            Dim objInlineCRACInfo As InlineCrackInfoVO

            ' For each duct, it draws the duct, then records each of its inline cracks along with
            ' the duct name at the same position in arrAllDuctsName. Index J in the two lists
            ' therefore always refers to the same pair.
            For i = 0 To ArrAllDuctInfo.Count - 1

                objMainDuct = New MainDuctVO
                objMainDuct = ArrAllDuctInfo(i)
                GenrateDuct(objMainDuct.Name)
                For J = 0 To objMainDuct.ArrInlineCrackInfo.Count - 1
                    objInlineCRACInfo = New InlineCrackInfoVO
                    objInlineCRACInfo = objMainDuct.ArrInlineCrackInfo(J)
                    ArrAllInlineInCrack.Add(objInlineCRACInfo)
                    arrAllDuctsName.Add(objMainDuct.Name)
                Next

            Next

            ' All crack links are reset first, so a crack that no duct lists any more ends with
            ' Ductflag 0 and an empty DuctName.
            For J = 0 To crack_count - 1
                crackObject(J).Ductflag = 0
                crackObject(J).DuctName = ""
            Next

            ' Matching compares CrackName with the crack object's name. Exit For keeps the first
            ' match, so a crack listed by two ducts is linked to the duct that comes earlier in
            ' ArrAllDuctInfo. A matched crack also gets ccSpec 3.
            For i = 0 To crack_count - 1
                For J = 0 To ArrAllInlineInCrack.Count - 1
                    Dim objCrackInfo As New InlineCrackInfoVO
                    objCrackInfo = ArrAllInlineInCrack(J)
                    If objCrackInfo.CrackName = crackObject(i).name Then
                        crackObject(i).Ductflag = 1
                        crackObject(i).ccSpec = 3
                        crackObject(i).DuctName = arrAllDuctsName(J)
                        Exit For
                    End If
                Next
            Next

        Catch ex As Exception
            ' Any error, including one raised inside GenrateDuct, ends the method with a message
            ' box. Crack objects not yet processed keep whatever values they had at that point.
            MsgBox(ex.Message)

        End Try
    End Sub

End Class
