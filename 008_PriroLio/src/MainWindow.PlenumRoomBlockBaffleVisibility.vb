' Shows or hides flagged block and baffle graphics on the design surface, grouping them by their
' loc value. The plenum routines handle loc 1, the room block routines handle loc 0 or 2, and the
' room baffle routines handle loc 0 only. Show routines append the graphic to drawingObjects and
' set visibility True, and hide routines call DeleteObject and set it False. That visibility field
' is what stops a graphic from being appended twice or deleted when it is not drawn. A separate
' routine copies performance-curve settings held in SupCoolSpeciModule into the SupCool object
' selected by SupCool_id.
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports PriroLio.GraphicObjects
Imports Welvoro.CoolSim
Imports Welvoro.Comm.Graphics
Imports System.Drawing.Printing

Partial Public Class MainWindow
        Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Removes each flagged, currently visible block whose loc is 0 or 2, and skips unflagged
    ''' blocks whatever their visibility.
    ''' </summary>
    Public Sub hideroomBlock1()

        Dim i As Integer
        ' Walks the first block_count slots of blockObject, so block_count must not exceed the
        ' array's length or indexing fails.
        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then

                If blockObject(i).visibility = True Then
                    If blockObject(i).loc = 0 Or blockObject(i).loc = 2 Then

                    Me.DesignSurface1.DeleteObject(blockObject(i).blockgraphicobject)
                    ' Invalidate runs once per matching block, but Windows Forms merges pending
                    ' invalidations into a single repaint.
                    Me.DesignSurface1.Invalidate()

                    ' Clears the selection after the delete, so the surface is not left holding a
                    ' selected object that is no longer drawn.
                    Me.DesignSurface1.SelectedObject = Nothing

                    blockObject(i).visibility = False
                    End If
                End If
            End If
        Next i


    End Sub
    ''' <summary>
    ''' Adds back flagged, hidden blocks with loc 1, so blocks with loc 0 or 2 are left for the room
    ''' routines.
    ''' </summary>
    Public Sub showplenumBlock1()
        Dim i As Integer


        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                If blockObject(i).visibility = False Then
                    If blockObject(i).loc = 1 Then
                        Me.DesignSurface1.drawingObjects.Add(blockObject(i).blockgraphicobject)
                        Me.DesignSurface1.Invalidate()
                        blockObject(i).visibility = True
                    End If
                End If
            End If
        Next i




    End Sub
    ''' <summary>
    ''' Counterpart of hideroomBlock1. The visibility check keeps a graphic that is already in
    ''' drawingObjects from being appended a second time.
    ''' </summary>
    Public Sub showroomBlock1()
        Dim i As Integer



        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                If blockObject(i).visibility = False Then
                    If blockObject(i).loc = 0 Or blockObject(i).loc = 2 Then
                        Me.DesignSurface1.drawingObjects.Add(blockObject(i).blockgraphicobject)
                        Me.DesignSurface1.Invalidate()
                        blockObject(i).visibility = True
                    End If
                End If
            End If

        Next i
    End Sub


    ''' <summary>
    ''' Baffles come from arlBaffleObject, whose Count bounds the loop, while blocks rely on
    ''' block_count. This show routine, like showroomBaffle1, ends with refreshGraphics, which the
    ''' hide routines do not call.
    ''' </summary>
    Public Sub showplenumBaffle1()


        Dim i As Integer


        For i = 0 To arlBaffleObject.Count - 1

            If arlBaffleObject(i).flag Then

                If arlBaffleObject(i).visibility = False Then

                    If arlBaffleObject(i).loc = 1 Then

                        ' CType converts baffleGraphicObject to GraphicObject and throws
                        ' InvalidCastException if it cannot be converted.
                        Me.DesignSurface1.drawingObjects.Add(CType(arlBaffleObject(i).baffleGraphicObject, GraphicObject))

                        Me.DesignSurface1.Invalidate()
                        arlBaffleObject(i).visibility = True
                    End If
                End If
            End If
        Next i
        refreshGraphics()


    End Sub

    ''' <summary>
    ''' Counterpart of showplenumBaffle1, which deletes flagged visible baffles with loc 1.
    ''' </summary>
    Public Sub hideplenumBaffle1()


        Dim i As Integer

        For i = 0 To arlBaffleObject.Count - 1
            If arlBaffleObject(i).flag Then
                If arlBaffleObject(i).visibility = True Then
                    If arlBaffleObject(i).loc = 1 Then

                        Me.DesignSurface1.DeleteObject(CType(arlBaffleObject(i).baffleGraphicObject, GraphicObject))
                        Me.DesignSurface1.Invalidate()
                        arlBaffleObject(i).visibility = False
                    End If
                End If
            End If
        Next i

    End Sub
    Public Sub showroomBaffle1()
        Dim i As Integer


        For i = 0 To arlBaffleObject.Count - 1

            If arlBaffleObject(i).flag Then
                If arlBaffleObject(i).visibility = False Then

                    ' Room baffles match loc 0 only, whereas room blocks also accept loc 2.
                    If arlBaffleObject(i).loc = 0 Then

                        Me.DesignSurface1.drawingObjects.Add(CType(arlBaffleObject(i).baffleGraphicObject, GraphicObject))

                        Me.DesignSurface1.Invalidate()
                        arlBaffleObject(i).visibility = True
                    End If
                End If
            End If
        Next i
        refreshGraphics()

    End Sub

    Public Sub hideroomBaffle1()


        Dim i As Integer

        For i = 0 To arlBaffleObject.Count - 1
            If arlBaffleObject(i).flag Then
                If arlBaffleObject(i).visibility = True Then
                    If arlBaffleObject(i).loc = 0 Then

                        Me.DesignSurface1.DeleteObject(CType(arlBaffleObject(i).baffleGraphicObject, GraphicObject))
                        Me.DesignSurface1.Invalidate()
                        arlBaffleObject(i).visibility = False
                    End If
                End If
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Copies the scalar curve settings first, then resizes and fills the data arrays of the object
    ''' at SupCool_id, which must be a valid index.
    ''' </summary>
    Public Sub changePerformdataForSupCool()

        Dim i As Integer
        SupCoolobject(SupCool_id).pcurve.num = SupCoolSpeciModule.supdatanum
        SupCoolobject(SupCool_id).pcurve.method = SupCoolSpeciModule.supmethod
        SupCoolobject(SupCool_id).pcurve.flowRate = SupCoolSpeciModule.supflowRate
        SupCoolobject(SupCool_id).pcurve.flowRateUnit = SupCoolSpeciModule.supflowRateUnit
        SupCoolobject(SupCool_id).pcurve.tstat = SupCoolSpeciModule.suptstat
        SupCoolobject(SupCool_id).pcurve.tstatu = SupCoolSpeciModule.suptstatu
        SupCoolobject(SupCool_id).pcurve.retu = SupCoolSpeciModule.supretu
        SupCoolobject(SupCool_id).pcurve.tempu = SupCoolSpeciModule.suptempu
        SupCoolobject(SupCool_id).pcurve.dropu = SupCoolSpeciModule.supdropu
        SupCoolobject(SupCool_id).pcurve.heatu = SupCoolSpeciModule.supheatu

        ' ReDim without Preserve discards the old contents. With upper bound supdatanum, each
        ' array holds supdatanum + 1 elements, while the loop fills only indices 0 to supdatanum -
        ' 1. For example, supdatanum 5 gives indices 0 to 5, fills 0 to 4, and leaves index 5 at
        ' its default value.
        ReDim SupCoolobject(SupCool_id).pcurve.data1(SupCoolSpeciModule.supdatanum)
        ReDim SupCoolobject(SupCool_id).pcurve.data2(SupCoolSpeciModule.supdatanum)
        ReDim SupCoolobject(SupCool_id).pcurve.data3(SupCoolSpeciModule.supdatanum)
        ReDim SupCoolobject(SupCool_id).pcurve.data4(SupCoolSpeciModule.supdatanum)
        ReDim SupCoolobject(SupCool_id).pcurve.data5(SupCoolSpeciModule.supdatanum)
        ReDim SupCoolobject(SupCool_id).pcurve.atu(SupCoolSpeciModule.supdatanum)
        ReDim SupCoolobject(SupCool_id).pcurve.hru(SupCoolSpeciModule.supdatanum)
        ReDim SupCoolobject(SupCool_id).pcurve.stu(SupCoolSpeciModule.supdatanum)
        ReDim SupCoolobject(SupCool_id).pcurve.tdu(SupCoolSpeciModule.supdatanum)

        For i = 0 To SupCoolSpeciModule.supdatanum - 1
            SupCoolobject(SupCool_id).pcurve.data1(i) = SupCoolSpeciModule.supdata1(i)
            SupCoolobject(SupCool_id).pcurve.data2(i) = SupCoolSpeciModule.supdata2(i)
            SupCoolobject(SupCool_id).pcurve.data3(i) = SupCoolSpeciModule.supdata3(i)
            SupCoolobject(SupCool_id).pcurve.data4(i) = SupCoolSpeciModule.supdata4(i)
            SupCoolobject(SupCool_id).pcurve.data5(i) = SupCoolSpeciModule.supdata5(i)
            SupCoolobject(SupCool_id).pcurve.atu(i) = SupCoolSpeciModule.supatu(i)
            ' Only one of hru, stu and tdu is filled, chosen by method 0, 1 or 2. The other two
            ' keep the defaults left by ReDim, and a method outside 0 to 2 leaves all three at
            ' default.
            If SupCoolobject(SupCool_id).pcurve.method = 0 Then SupCoolobject(SupCool_id).pcurve.hru(i) = SupCoolSpeciModule.suphru(i)

            If SupCoolobject(SupCool_id).pcurve.method = 1 Then SupCoolobject(SupCool_id).pcurve.stu(i) = SupCoolSpeciModule.supstu(i)
            If SupCoolobject(SupCool_id).pcurve.method = 2 Then SupCoolobject(SupCool_id).pcurve.tdu(i) = SupCoolSpeciModule.suptdu(i)
        Next
        ' Sets coolSpec to 2 only after every array has been copied.
        SupCoolobject(SupCool_id).coolSpec = 2

    End Sub





End Class
