' Adds or removes the graphic pieces of several kinds of model objects on a design surface, to
' show or hide them: coolers whose make is XDO, grilles, baffles, cables, tiles, racks and the
' units held in crackObject. Each routine walks its array up to the matching count, skips entries
' whose flag is False, and checks a per-entry visibility Boolean. Pieces are added to
' drawingObjects to show them or removed with DeleteObject to hide them, and the Boolean is then
' flipped, so repeating a call leaves entries already in that state alone. Grilles use flag2 in
' drawGrill and deleteGrill. Most routines work on DesignSurface1, while the crackObject overloads
' taking id work on DesignSurface2.
Imports PriroLio.DTCTUtilityClasses.OtherUtilityClasses
Imports GraphicObjects
Imports GraphicsSurface
Imports System, System.Collections
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.VisualBasic
Imports PriroLio.DTCTUtilityClasses
Imports System.Math
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Imports Welvoro.Comm.Gui
Imports Welvoro.Comm.Graphics

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    'This file contains the Main form for the DTCT
    Public Sub hideXDO1()
        ' Only entries with flag True, make XDO and visibility True are changed. Because
        ' visibility is set False at the end, a second call skips every cooler it has already
        ' hidden.
        For i = 0 To SupCool_count - 1
            If SupCoolobject(i).flag = True Then
                If SupCoolobject(i).make = SupCoolList.XDO Then
                    If SupCoolobject(i).visibility = True Then
                        ' The line array is walked only to num-2 while the per-point arrays below
                        ' go to num-1. For num = 4 this deletes lineobject(0) to lineobject(2),
                        ' three items, while the later loops each cover four slots.
                        For j = 0 To SupCoolobject(i).num - 2
                            DesignSurface1.DeleteObject(SupCoolobject(i).lineobject(j))
                        Next
                        DesignSurface1.DeleteObject(SupCoolobject(i).SupCoolGraphicobject)
                        ' The arrow and ln objects may be Nothing, so each is removed only when
                        ' set.
                        If SupCoolobject(i).arrowobject IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(i).arrowobject)
                        End If
                        If SupCoolobject(i).lnobject IsNot Nothing Then
                            DesignSurface1.DeleteObject(SupCoolobject(i).lnobject)
                        End If
                        ' Each per-point array is indexed 0 to num-1, and any slot may be Nothing,
                        ' so every slot is checked before removal.
                        For j = 0 To SupCoolobject(i).num - 1
                            If SupCoolobject(i).statObject(j) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(i).statObject(j))
                            End If
                        Next
                        For j = 0 To SupCoolobject(i).num - 1
                            If SupCoolobject(i).cross_statobject(j) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(i).cross_statobject(j))
                            End If
                        Next
                        For j = 0 To SupCoolobject(i).num - 1
                            If SupCoolobject(i).cross_coilobject(j) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(i).cross_coilobject(j))
                            End If
                        Next
                        For j = 0 To SupCoolobject(i).num - 1
                            If SupCoolobject(i).fan1object(j) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(i).fan1object(j))
                            End If
                        Next
                        For j = 0 To SupCoolobject(i).num - 1
                            If SupCoolobject(i).coilObject(j) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(i).coilObject(j))
                            End If
                        Next
                        For j = 0 To SupCoolobject(i).num - 1
                            If SupCoolobject(i).fan2object(j) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(i).fan2object(j))
                            End If
                        Next
                        For j = 0 To SupCoolobject(i).num - 1
                            If SupCoolobject(i).fan3object(j) IsNot Nothing Then
                                DesignSurface1.DeleteObject(SupCoolobject(i).fan3object(j))
                            End If
                        Next

                        If SupCoolobject(i).make = SupCoolList.XDO Then
                            ' The nested XDO line objects are walked over their own Length rather
                            ' than num, so their count does not depend on the cooler's point
                            ' count.
                            For j = 0 To SupCoolobject(i).XDO.lineobject.Length - 1
                                If SupCoolobject(i).XDO.lineobject(j) IsNot Nothing Then
                                    DesignSurface1.DeleteObject(SupCoolobject(i).XDO.lineobject(j))
                                End If
                            Next
                        End If
                        SupCoolobject(i).visibility = False
                    End If
                End If
            End If
        Next
        ' A single refresh is made after every matching cooler has been removed, not one per
        ' cooler.
        refreshGraphics()
    End Sub


    ''' <summary>
    ''' Removes each visible grille's body and both of its line arrays over their full Length, then
    ''' marks it hidden.
    ''' </summary>
    Public Sub hideGrill1()
        For i = 0 To gril_count - 1
            If grilobject(i).flag = True Then
                If grilobject(i).visibility = True Then
                    DesignSurface1.DeleteObject(grilobject(i).grilGraphicobject)
                    For j = 0 To grilobject(i).lineobject1.Length - 1
                        DesignSurface1.DeleteObject(grilobject(i).lineobject1(j))
                    Next
                    For j = 0 To grilobject(i).lineobject2.Length - 1
                        DesignSurface1.DeleteObject(grilobject(i).lineobject2(j))
                    Next
                    ' Only visibility changes here. flag and flag2 stay True, so deleteGrill can
                    ' still remove the entry later.
                    grilobject(i).visibility = False
                End If
            End If
        Next
        refreshGraphics()
    End Sub
    ''' <summary>
    ''' Chooses entries by flag2, the drawn marker set by drawGrill, rather than by visibility.
    ''' After removal it clears flag, flag2 and name, so every loop in this class that tests flag
    ''' skips the entry from then on.
    ''' </summary>
    Public Sub deleteGrill()
        For i = 0 To gril_count - 1
            If grilobject(i).flag = True Then
                If grilobject(i).flag2 = True Then
                    DesignSurface1.DeleteObject(grilobject(i).grilGraphicobject)
                    For j = 0 To grilobject(i).lineobject1.Length - 1
                        DesignSurface1.DeleteObject(grilobject(i).lineobject1(j))
                    Next
                    For j = 0 To grilobject(i).lineobject2.Length - 1
                        DesignSurface1.DeleteObject(grilobject(i).lineobject2(j))
                    Next
                    grilobject(i).flag2 = False
                    grilobject(i).flag = False
                    grilobject(i).name = ""
                End If
            End If
        Next
        refreshGraphics()
    End Sub
    ''' <summary>
    ''' Adds every grille whose flag2 is False, whatever its flag or visibility, then sets both flag
    ''' and flag2 True. visibility is not set here, so hideGrill1 removes these pieces only if
    ''' visibility was already True.
    ''' </summary>
    Public Sub drawGrill()
        For i = 0 To gril_count - 1
            If grilobject(i).flag2 = False Then
                DesignSurface1.drawingObjects.Add(grilobject(i).grilGraphicobject)
                For j = 0 To grilobject(i).lineobject1.Length - 1
                    DesignSurface1.drawingObjects.Add(grilobject(i).lineobject1(j))
                Next
                For j = 0 To grilobject(i).lineobject2.Length - 1
                    DesignSurface1.drawingObjects.Add(grilobject(i).lineobject2(j))
                Next
                ' Each added grille is invalidated at once, and refreshGraphics runs once after
                ' the loop.
                DesignSurface1.Invalidate()
                grilobject(i).flag2 = True
                grilobject(i).flag = True
            End If
        Next
        refreshGraphics()
    End Sub
    Public Sub hideBaffle1()
        ' Baffles come from a collection sized by its Count rather than a separate count field.
        ' Only the single baffle graphic is removed, and there is no final refreshGraphics, only a
        ' per-item Invalidate.
        For i = 0 To arlBaffleObject.Count - 1
            If arlBaffleObject(i).flag Then
                If arlBaffleObject(i).visibility = True Then
                    DesignSurface1.DeleteObject(arlBaffleObject(i).baffleGraphicObject)
                    DesignSurface1.Invalidate()
                    arlBaffleObject(i).visibility = False
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each cable has one graphic. Showing adds it only when visibility is False, so repeated calls
    ''' do not add it twice.
    ''' </summary>
    Public Sub showCable1()
        For i = 0 To cable_count - 1
            If cableObject(i).flag = True Then
                If cableObject(i).visibility = False Then
                    DesignSurface1.drawingObjects.Add(cableObject(i).cablegraphicobject)
                    DesignSurface1.Invalidate()
                    cableObject(i).visibility = True
                End If
            End If
        Next
        refreshGraphics()
    End Sub
    ''' <summary>
    ''' This mirrors showCable1 but ends without refreshGraphics and relies on the per-cable
    ''' Invalidate.
    ''' </summary>
    Public Sub hideCable1()
        For i = 0 To cable_count - 1
            If cableObject(i).flag = True Then
                If cableObject(i).visibility = True Then
                    DesignSurface1.DeleteObject(cableObject(i).cablegraphicobject)
                    DesignSurface1.Invalidate()
                    cableObject(i).visibility = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both line loops stop at Length-2, so the last element of each array is never added. For a
    ''' Length of 5, indices 0 to 3 are drawn.
    ''' </summary>
    Public Sub showTile1()
        For i = 0 To tile_count - 1
            If tileobject(i).flag = True Then
                If tileobject(i).visibility = False Then
                    DesignSurface1.drawingObjects.Add(tileobject(i).tileGraphicobject)
                    For j = 0 To tileobject(i).lineobject2.Length - 2
                        DesignSurface1.drawingObjects.Add(tileobject(i).lineobject2(j))
                    Next
                    For j = 0 To tileobject(i).lineobject.Length - 2
                        DesignSurface1.drawingObjects.Add(tileobject(i).lineobject(j))
                    Next
                    DesignSurface1.Invalidate()
                    tileobject(i).visibility = True
                End If
            End If
        Next
        refreshGraphics()
    End Sub
    Public Sub hideTile1()
        For i = 0 To tile_count - 1
            If tileobject(i).flag = True Then
                If tileobject(i).visibility = True Then
                    ' The same Length-2 bounds as in showTile1 are used, so hiding removes exactly
                    ' the lines that showing added: first lineobject2, then the body, then
                    ' lineobject.
                    For j = 0 To tileobject(i).lineobject2.Length - 2
                        DesignSurface1.DeleteObject(tileobject(i).lineobject2(j))
                    Next
                    DesignSurface1.DeleteObject(tileobject(i).tileGraphicobject)
                    For j = 0 To tileobject(i).lineobject.Length - 2
                        DesignSurface1.DeleteObject(tileobject(i).lineobject(j))
                    Next
                    tileobject(i).visibility = False
                End If
            End If
        Next
    End Sub
    Public Sub hideRack1()
        ' When plot_mode is True nothing happens, so racks stay on the surface and their
        ' visibility stays True.
        If plot_mode = False Then
            For i = 0 To rack_count - 1
                If rackObject(i).flag = True Then
                    If rackObject(i).visibility = True Then
                        DesignSurface1.DeleteObject(rackObject(i).rackGraphicobject)
                        DesignSurface1.DeleteObject(rackObject(i).dirObject)
                        ' Uses the same Length-2 bound as the tile routines, so the last line
                        ' element is not removed here.
                        For j = 0 To rackObject(i).lineObject.Length - 2
                            DesignSurface1.DeleteObject(rackObject(i).lineObject(j))
                        Next
                        For j = 0 To rackObject(i).num - 1
                            ' The guard tests whether the whole array exists, not the single
                            ' element. When it exists, elements 0 to num-1 are each passed to
                            ' DeleteObject.
                            If rackObject(i).ductGraphicObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(rackObject(i).ductGraphicObject(j))
                            End If
                        Next
                        For j = 0 To rackObject(i).num - 1
                            ' The cable array is guarded the same way as the duct array, per array
                            ' rather than per element.
                            If rackObject(i).cableGraphicObject IsNot Nothing Then
                                DesignSurface1.DeleteObject(rackObject(i).cableGraphicObject(j))
                            End If
                        Next
                        If rackObject(i).textObject IsNot Nothing Then
                            DesignSurface1.DeleteObject(rackObject(i).textObject)
                        End If
                        rackObject(i).visibility = False
                    End If
                End If
            Next
        Else
        End If
    End Sub
    ''' <summary>
    ''' Units in crackObject track their state in the field spelled visiblility. All four routines
    ''' below share that one field for both surfaces, so after showCrac() marks a unit visible,
    ''' showCrac(id) adds nothing for it to DesignSurface2.
    ''' </summary>
    Public Sub showCrac()
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If crackObject(i).visiblility = False Then
                    ' The body is always added. The direction, rectangle and two text pieces are
                    ' added only when set. statObject is added by neither show routine, while both
                    ' hide routines remove it when it is set.
                    DesignSurface1.drawingObjects.Add(crackObject(i).crackGraphicObject)
                    If Not (crackObject(i).dirObject Is Nothing) Then
                        DesignSurface1.drawingObjects.Add(crackObject(i).dirObject)
                    End If
                    If Not (crackObject(i).recObject Is Nothing) Then
                        DesignSurface1.drawingObjects.Add(crackObject(i).recObject)
                    End If
                    If Not (crackObject(i).makeText Is Nothing) Then
                        DesignSurface1.drawingObjects.Add(crackObject(i).makeText)
                    End If
                    If Not (crackObject(i).text Is Nothing) Then
                        DesignSurface1.drawingObjects.Add(crackObject(i).text)
                    End If
                    DesignSurface1.Invalidate()
                    crackObject(i).visiblility = True
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The id argument is never read; it only selects this overload, which targets DesignSurface2
    ''' instead of DesignSurface1.
    ''' </summary>
    Public Sub showCrac(ByVal id As Integer)
        '#### This function differs with the show function,
        '    ####in that it draws the graphcic objects in Designsurface2
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If crackObject(i).visiblility = False Then
                    DesignSurface2.drawingObjects.Add(crackObject(i).crackGraphicObject)
                    If Not (crackObject(i).dirObject Is Nothing) Then
                        DesignSurface2.drawingObjects.Add(crackObject(i).dirObject)
                    End If
                    If Not (crackObject(i).recObject Is Nothing) Then
                        DesignSurface2.drawingObjects.Add(crackObject(i).recObject)
                    End If
                    If Not (crackObject(i).makeText Is Nothing) Then
                        DesignSurface2.drawingObjects.Add(crackObject(i).makeText)
                    End If
                    If Not (crackObject(i).text Is Nothing) Then
                        DesignSurface2.drawingObjects.Add(crackObject(i).text)
                    End If
                    ' Each shown unit is invalidated on DesignSurface2, and this routine makes no
                    ' refreshGraphics call.
                    DesignSurface2.Invalidate()
                    crackObject(i).visiblility = True
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes each visible unit's optional pieces, each only when set, and then its body from
    ''' DesignSurface1. There is no refresh call, so redrawing is left to the caller or to later
    ''' invalidation.
    ''' </summary>
    Public Sub hideCRAC()
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If crackObject(i).visiblility = True Then
                    If crackObject(i).statObject IsNot Nothing Then
                        DesignSurface1.DeleteObject(crackObject(i).statObject)
                    End If
                    If Not (crackObject(i).dirObject Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(i).dirObject)
                    End If
                    If Not (crackObject(i).recObject Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(i).recObject)
                    End If
                    If Not (crackObject(i).makeText Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(i).makeText)
                    End If
                    If Not (crackObject(i).text Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(i).text)
                    End If
                    ' The body is removed after its attached pieces, and visibility is then
                    ' cleared so the shared state matches DesignSurface1.
                    DesignSurface1.DeleteObject(crackObject(i).crackGraphicObject)
                    crackObject(i).visiblility = False
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works the same as hideCRAC() but removes from DesignSurface2. id is not read, and the shared
    ''' visiblility field is cleared, which also stops hideCRAC() from acting on these units.
    ''' </summary>
    Public Sub hideCRAC(ByVal id As Integer)
        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If crackObject(i).visiblility = True Then
                    If crackObject(i).statObject IsNot Nothing Then
                        DesignSurface2.DeleteObject(crackObject(i).statObject)
                    End If
                    If Not (crackObject(i).dirObject Is Nothing) Then
                        DesignSurface2.DeleteObject(crackObject(i).dirObject)
                    End If
                    If Not (crackObject(i).recObject Is Nothing) Then
                        DesignSurface2.DeleteObject(crackObject(i).recObject)
                    End If
                    If Not (crackObject(i).makeText Is Nothing) Then
                        DesignSurface2.DeleteObject(crackObject(i).makeText)
                    End If
                    If Not (crackObject(i).text Is Nothing) Then
                        DesignSurface2.DeleteObject(crackObject(i).text)
                    End If
                    DesignSurface2.DeleteObject(crackObject(i).crackGraphicObject)
                    crackObject(i).visiblility = False
                End If
            End If
        Next
    End Sub

End Class
