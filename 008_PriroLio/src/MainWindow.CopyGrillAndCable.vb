Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports Welvoro.CoolSim
Imports Welvoro.RSFLib
Imports PriroLio.GraphicObjects
Imports System.Math
Imports Welvoro.Comm


Partial Public Class MainWindow

    Inherits System.Windows.Forms.Form




    'this sub is used to copy the object one by one
    Public Sub copyTheGrill(ByVal selectobj As PriroLio.GraphicObjects.GraphicObject, ByVal dx As Double, ByVal dz As Double, ByVal N As Integer)
        ' Copies the active grill whose name matches selectobj up to N times, offsetting by dx and
        ' dz, and stops at the first copy that is out of the room or overlaps another object.
        Dim i As Integer
        Dim j As Integer
        Dim len As Double
        Dim wid As Double
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim g1, g2, g3 As Double
        Dim a, b, k11 As Integer
        Dim D As PriroLio.GraphicObjects.GraphicObject
        Dim myregion As Region

        'copy current Selected grill object for N times
        For a = 0 To gril_count - 1
            ' Only active entries (flag True) are matched by name. If none matches, Gril_id keeps
            ' the value it held before this call.
            If grilobject(a).flag = True Then
                If selectobj.Name = grilobject(a).name Then
                    DesignSurface1.SelectedObject = grilobject(a).grilGraphicobject
                    editGrilUpdate()
                    Gril_id = a
                    Exit For
                End If
            End If
        Next a
        'Find out the length and width of the current selected grill object
        len = returntofeetindex(grilobject(Gril_id).len, grilobject(Gril_id).lunit)
        wid = returntofeetindex(grilobject(Gril_id).wid, grilobject(Gril_id).wunit)
        j = grilobject(Gril_id).num
        'Make sure the length and width of the selected grill object is stored in feet into variable len and wid
        Select Case grilobject(Gril_id).xunit
            Case 0
                len *= 1
            Case 1
                len *= 12
            Case 2
                len *= 12
            Case 3
                len *= 12
        End Select
        Select Case grilobject(Gril_id).zunit
            Case 0
                wid *= 1
            Case 1
                wid *= 12
            Case 2
                wid *= 0.3048
            Case 3
                wid *= 30.48
            Case 4
                wid *= 304.8
        End Select
        'Find out the X and Z position in feet for the Selected grill object
        x = returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit)
        y = returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit)
        'Find out the width and height of the grill object in pixel
        z = grilobject(Gril_id).grilGraphicobject.Width
        g1 = grilobject(Gril_id).grilGraphicobject.Height
        'Based on the value of X and Z distance of grill object and dx and dz copy the object'
        For i = 0 To N - 1
            'Use counter i to copy the object in X and Z direction
            x = returntofeetindex(grilobject(Gril_id).xdist, grilobject(Gril_id).xunit)
            y = returntofeetindex(grilobject(Gril_id).zdist, grilobject(Gril_id).zunit)
            ' dx and dz always go through unit index 0, whatever units the source grill uses.
            x += returntofeetindex(dx, 0)
            y += returntofeetindex(dz, 0)
            ' grilobject must already have a slot at gril_count for every copy, because the array
            ' is not resized here. xdist and zdist hold feet until the Select Case blocks below
            ' rescale them.
            grilobject(gril_count).xdist = x
            grilobject(gril_count).zdist = y

            'Convert the position of the new grill object into pixel'
            x = (snapToGrid(x, 0) * convertGraphLength) + Origin_x - sdx
            y = (snapToGrid(y, 2) * convertGraphLength) + Origin_y - sdz

            'check whether the grill object name is matching with an existing grill object name or not
            'if matching then get assigned to someother unique one'
            For k11 = 0 To gril_count - 1
                If GrillModule.name = grilobject(k11).name Then
                    GrillModule.name = "Grill_" & gril_count + 1
                End If
            Next k11

            'Calling function to draw the grill object on the design surface'
            grilobject(gril_count).name = GrillModule.name
            grilobject(gril_count).len = grilobject(Gril_id).len
            grilobject(gril_count).wid = grilobject(Gril_id).wid
            grilobject(gril_count).lunit = grilobject(Gril_id).lunit
            grilobject(gril_count).wunit = grilobject(Gril_id).wunit
            grilobject(gril_count).visibility = grilobject(Gril_id).visibility
            grilobject(gril_count).flag2 = grilobject(Gril_id).flag2
            createGrilObject(x, y, z, g1, grilobject(gril_count).name, grilobject(Gril_id).color, grilobject(Gril_id).align, gril_count, grilobject(Gril_id).num)
            grilobject(gril_count).flag = True
            grilobject(gril_count).align = grilobject(Gril_id).align
            grilobject(gril_count).num = grilobject(Gril_id).num
            grilobject(gril_count).inds = grilobject(Gril_id).inds
            grilobject(gril_count).perOpenArea = grilobject(Gril_id).perOpenArea
            grilobject(gril_count).perOpenAreaUnit = grilobject(Gril_id).perOpenAreaUnit
            grilobject(gril_count).xunit = grilobject(Gril_id).xunit
            grilobject(gril_count).zunit = grilobject(Gril_id).zunit
            grilobject(gril_count).color = grilobject(Gril_id).color

            'Converting the location of the newly created Grill object into its units'
            Select Case grilobject(gril_count).xunit
                Case 0
                    grilobject(gril_count).xdist = 1 * grilobject(gril_count).xdist
                Case 1
                    grilobject(gril_count).xdist = 12 * grilobject(gril_count).xdist
                Case 2
                    grilobject(gril_count).xdist = 0.3048 * grilobject(gril_count).xdist
                Case 3
                    grilobject(gril_count).xdist = 30.48 * grilobject(gril_count).xdist
                Case 4
                    grilobject(gril_count).xdist = 304.8 * grilobject(gril_count).xdist
            End Select
            Select Case grilobject(gril_count).zunit
                Case 0
                    grilobject(gril_count).zdist = 1 * grilobject(gril_count).zdist
                Case 1
                    grilobject(gril_count).zdist = 12 * grilobject(gril_count).zdist
                Case 2
                    grilobject(gril_count).zdist = 0.3048 * grilobject(gril_count).zdist
                Case 3
                    grilobject(gril_count).zdist = 30.48 * grilobject(gril_count).zdist
                Case 4
                    grilobject(gril_count).zdist = 304.8 * grilobject(gril_count).zdist
            End Select
            'Find out the width and height of the newly created grill object in pixel
            g2 = grilobject(gril_count).grilGraphicobject.Width
            g3 = grilobject(gril_count).grilGraphicobject.Height

            'Checking Whether the newly Created Grill Object is OUT of ROOM or INTERSECTING with other OBJECT'
            Dim newGrilObj As New RectangleGraphic(x, y, g2, g3)
            newGrilObj.LineWidth = (line_width) / 5
            newGrilObj.LineColor = Color.Black
            D = newGrilObj
            ' Pat is a shared path, so it is reset before each copy to test only the new
            ' rectangle.
            Pat.Reset()
            ' With Option Strict Off, the Double position and size narrow to Integer here, so each
            ' is rounded to the nearest whole pixel, with ties going to even.
            Pat.AddRectangle(New Rectangle(D.X, D.Y, D.Width, D.Height))
            myregion = New Region(Pat)

            If intersect(myregion, -1, -1, -1, -1, -1, -1, gril_count, -1, copy_intersect) = True Then
                MsgBox("Newly created object is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                For b = 0 To (grilobject(gril_count).lineobject2.Length - 1)
                    DesignSurface1.DeleteObject(grilobject(gril_count).lineobject2(b))
                Next b
                For b = 0 To (grilobject(gril_count).lineobject1.Length - 1)
                    DesignSurface1.DeleteObject(grilobject(gril_count).lineobject1(b))
                Next b
                DesignSurface1.DeleteObject(grilobject(gril_count).grilGraphicobject)
                grilobject(gril_count).flag = False
                ' A rejected copy still uses up its slot. gril_count advances while flag stays
                ' False, so later name lookups skip it and the next copy gets a fresh slot.
                gril_count = gril_count + 1
                ' This prepares the default name for the next grill created.
                GrillModule.name = "Grill_" & gril_count.ToString
                DesignSurface1.SelectedObject = Nothing
                editPanel.Visible = False
                ' No further copies are attempted after the first rejected one.
                Exit For
            Else
                gril_count = gril_count + 1
                GrillModule.name = "Grill_" & gril_count.ToString
            End If
            ' gril_count was already advanced, so gril_count - 1 is the copy just made, and it
            ' stays selected for editing.
            DesignSurface1.SelectedObject = grilobject(gril_count - 1).grilGraphicobject
            editGrilUpdate()
        Next i
    End Sub

    'this sub is used to copy the object one by one'
    Public Sub copyTheCable(ByVal selectObj As PriroLio.GraphicObjects.GraphicObject, ByVal dx As Double, ByVal dz As Double, ByVal N As Integer)
        ' Copies the active cable whose name matches selectObj up to N times, offsetting by dx and
        ' dz, and stops at the first copy that is out of the room or overlaps another object.
        Dim i As Integer
        Dim len As Double
        Dim wid As Double
        Dim X1 As Double
        Dim Y1 As Double
        Dim k11 As Integer
        Dim myregion2 As Region
        Dim g1, g2, g3 As Double
        Dim a As Integer
        Dim g4 As Double

        Dim D As PriroLio.GraphicObjects.GraphicObject

        'copy current Selected cable object for N times'
        For a = 0 To cable_count - 1
            ' Only active cables are matched. Without a match, Cable_id keeps its previous value.
            If cableObject(a).flag = True Then
                If selectObj.Name = cableObject(a).name Then
                    DesignSurface1.SelectedObject = cableObject(a).cablegraphicobject
                    editcableUpdate()
                    Cable_id = a
                    Exit For
                End If
            End If
        Next a
        'Find out the length and width of the current selected cable object'
        len = returntofeetindex(cableObject(Cable_id).len, cableObject(Cable_id).lenunit)
        wid = returntofeetindex(cableObject(Cable_id).wid, cableObject(Cable_id).widunit)

        'Make sure the length and width of the selected cable object is stored in feet into variable len and wid'
        Select Case cableObject(Cable_id).xunit
            Case 0
                len *= 1
            Case 1
                len *= 12
            Case 2
                len *= 12
            Case 3
                len *= 12
        End Select
        Select Case cableObject(Cable_id).zunit
            Case 0
                wid *= 1
            Case 1
                wid *= 12
            Case 2
                wid *= 30.48
            Case 3
                wid *= 304.8
        End Select

        'Find out the X and Z position in pixel for the Selected cable object'
        X1 = returntofeetindex(cableObject(Cable_id).x, cableObject(Cable_id).xunit) * convertGraphLength + Origin_x
        Y1 = returntofeetindex(cableObject(Cable_id).z, cableObject(Cable_id).zunit) * convertGraphLength + Origin_y

        'Find out the width and height of the cable Object in pixel'
        g1 = returntofeetindex(cableObject(Cable_id).len, cableObject(Cable_id).lenunit) * convertGraphLength
        g2 = returntofeetindex(cableObject(Cable_id).wid, cableObject(Cable_id).widunit) * convertGraphLength

        'Based on the value of X and Z distance of cable object and dx and dz copy the object'
        For i = 0 To N - 1
            'Use counter i to copy the object in X and Z direction'
            X1 = X1 + returntofeetindex(dx, 0) * convertGraphLength
            Y1 = Y1 + returntofeetindex(dz, 0) * convertGraphLength

            ' This converts to feet relative to the origin and sdx, snaps, and returns to pixels
            ' without adding sdx back. Example: X1 250, Origin_x 100, sdx 10 and
            ' convertGraphLength 20 give 140/20 = 7, so with 7 on the grid X1 becomes 7*20+100 =
            ' 240.
            X1 = snapToGrid((X1 - Origin_x - sdx) / convertGraphLength, 0) * convertGraphLength + Origin_x
            Y1 = snapToGrid((Y1 - Origin_y - sdz) / convertGraphLength, 2) * convertGraphLength + Origin_y

            ' Same single-pass check against createCableName.Text, which gives
            ' Cable_<cable_count+1> on a match.
            For k11 = 0 To cable_count - 1
                If createCableName.Text = cableObject(k11).name Then
                    createCableName.Text = "Cable_" & cable_count + 1
                End If
            Next k11

            'Calling function to draw the cable object on the design surface
            cableObject(cable_count).name = createCableName.Text
            createCableObject(X1, Y1, g1, g2, cableObject(Cable_id).clr, cableObject(cable_count).name, cable_count)
            cableObject(cable_count).flag = True

            'Storing the Information of newly created cable object'
            cableObject(cable_count).xunit = cableObject(Cable_id).xunit
            cableObject(cable_count).zunit = cableObject(Cable_id).zunit
            cableObject(cable_count).lenunit = cableObject(Cable_id).lenunit
            cableObject(cable_count).widunit = cableObject(Cable_id).widunit
            cableObject(cable_count).visibility = cableObject(Cable_id).visibility
            cableObject(cable_count).len = cableObject(Cable_id).len
            cableObject(cable_count).wid = cableObject(Cable_id).wid
            ' x and z are read back from the drawn graphic rather than from X1 and Y1, then
            ' snapped in feet before the unit rescale below.
            cableObject(cable_count).x = snapToGrid((cableObject(cable_count).cablegraphicobject.X - Origin_x - sdx) / convertGraphLength, 0)
            cableObject(cable_count).z = snapToGrid((cableObject(cable_count).cablegraphicobject.Y - Origin_y - sdz) / convertGraphLength, 2)
            cableObject(cable_count).open = cableObject(Cable_id).open
            cableObject(cable_count).openunit = cableObject(Cable_id).openunit
            cableObject(cable_count).clr = cableObject(Cable_id).clr
            'calculating the location'
            Select Case cableObject(cable_count).xunit
                Case 0
                    cableObject(cable_count).x = 1 * cableObject(cable_count).x
                Case 1
                    cableObject(cable_count).x = 12 * cableObject(cable_count).x
                Case 2
                    cableObject(cable_count).x = 0.3048 * cableObject(cable_count).x
                Case 3
                    cableObject(cable_count).x = 30.48 * cableObject(cable_count).x
                Case 4
                    cableObject(cable_count).x = 304.8 * cableObject(cable_count).x
            End Select
            Select Case cableObject(cable_count).zunit
                Case 0
                    cableObject(cable_count).z = 1 * cableObject(cable_count).z
                Case 1
                    cableObject(cable_count).z = 12 * cableObject(cable_count).z
                Case 2
                    cableObject(cable_count).z = 0.3048 * cableObject(cable_count).z
                Case 3
                    cableObject(cable_count).z = 30.48 * cableObject(cable_count).z
                Case 4
                    cableObject(cable_count).z = 304.8 * cableObject(cable_count).z
            End Select
            'calculating the length and wid'
            g3 = cableObject(cable_count).cablegraphicobject.Width
            g4 = cableObject(cable_count).cablegraphicobject.Height
            'Checking Whether the newly Created Cable Object is OUT of ROOM or INTERSECTING with other OBJECT'
            Dim newcableobj As New RectangleGraphic(X1, Y1, g3, g4)
            D = newcableobj
            Pat.Reset()
            Pat.AddRectangle(New Rectangle(D.X, D.Y, D.Width, D.Height))
            myregion2 = New Region(Pat)
            If intersect(myregion2, -1, -1, -1, -1, -1, cable_count, -1, -1, copy_intersect) = True Then
                MsgBox("Newly created object is either out of Room or intersecting with other objects", MsgBoxStyle.Information)
                DesignSurface1.DeleteObject(cableObject(cable_count).cablegraphicobject)
                cableObject(cable_count).flag = False
                ' A rejected cable also keeps its slot with flag False, and the remaining copies
                ' are not attempted.
                cable_count = cable_count + 1
                createCableName.Text = "Cable_" & cable_count.ToString
                DesignSurface1.SelectedObject = Nothing
                editPanel.Visible = False
                Exit For
            Else
                cable_count = cable_count + 1
                createCableName.Text = "Cable_" & cable_count.ToString
            End If
            ' cable_count - 1 is the copy just made, and it stays selected for editing.
            DesignSurface1.SelectedObject = cableObject(cable_count - 1).cablegraphicobject
            editcableUpdate()
        Next i
    End Sub

End Class
