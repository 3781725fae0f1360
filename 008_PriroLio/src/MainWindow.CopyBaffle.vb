' Makes N copies of the selected baffle, each shifted by the given offsets, and adds each one to
' the room drawing. copyTheBaffle finds the source record in arlBaffleObject and keeps its index
' in Baffle_id. For each copy it builds a BaffleVO, draws its shapes with createBaffleObject, and
' tests it against other objects and the room height. It relies on shared form state:
' baffle_count, baffleName, the gObject and sobject fields, the Pat path, and the edit panel's
' location and plane selectors.
Option Strict Off
Option Explicit On
Imports PriroLio.GraphicObjects
Imports PriroLio.GraphicObjects.Strings
Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Windows.Forms
Imports System.Math
Imports System.Security.Permissions
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The parameters come in the order dx, dz, dy. dx and dz add up from one copy to the next, but
    ''' dy is applied once, the same for every copy. Each offset is converted with the unit of the
    ''' source coordinate it is added to.
    ''' </summary>
    Public Sub copyTheBaffle(ByVal selectobj As GraphicObject, ByVal dx As Double, ByVal dz As Double, ByVal dy As Double, ByVal N As Integer)
        Try
            Dim i As Integer
            Dim firstx, firsty, firstz As Double
            Dim sx, sy, sz As Double
            ' Only records whose flag is set can be matched. The match selects the source's
            ' rectangle on the design surface and sets Baffle_id, which every later line reads.
            For i = 0 To arlBaffleObject.Count - 1
                If CBool(arlBaffleObject.Item(i).flag) Then
                    If selectobj.Name = arlBaffleObject.Item(i).name Then
                        DesignSurface1.SelectedObject = arlBaffleObject.Item(i).bafflerecObject
                        editBaffleupdate()
                        Baffle_id = i

                        Exit For
                    End If
                End If
            Next

            ' These are the source's extents as differences of returntofeetindex results. The
            ' Select blocks below scale each one back by a factor picked from its start unit
            ' index. For example, a difference of 3 with SxUnit 1 becomes 36.
            firstx = returntofeetindex(arlBaffleObject(Baffle_id).Ex, arlBaffleObject(Baffle_id).ExUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sx, arlBaffleObject(Baffle_id).SxUnit)
            firsty = returntofeetindex(arlBaffleObject(Baffle_id).Ey, arlBaffleObject(Baffle_id).EyUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sy, arlBaffleObject(Baffle_id).SyUnit)
            firstz = returntofeetindex(arlBaffleObject(Baffle_id).Ez, arlBaffleObject(Baffle_id).EzUnit) - returntofeetindex(arlBaffleObject(Baffle_id).Sz, arlBaffleObject(Baffle_id).SzUnit)
            ' The factors 12, 0.3048, 30.48 and 304.8 are the feet-to-inch, metre, centimetre and
            ' millimetre ratios. An index outside 0 to 4 leaves the value unchanged.
            Select Case arlBaffleObject(Baffle_id).SxUnit
                Case 0
                    firstx = 1 * firstx
                Case 1
                    firstx = 12 * firstx
                Case 2
                    firstx = 0.3048 * firstx
                Case 3
                    firstx = 30.48 * firstx
                Case 4
                    firstx = 304.8 * firstx
            End Select
            Select Case arlBaffleObject(Baffle_id).SyUnit
                Case 0
                    firsty = 1 * firsty
                Case 1
                    firsty = 12 * firsty
                Case 2
                    firsty = 0.3048 * firsty
                Case 3
                    firsty = 30.48 * firsty
                Case 4
                    firsty = 304.8 * firsty
            End Select
            Select Case arlBaffleObject(Baffle_id).SzUnit
                Case 0
                    firstz = 1 * firstz
                Case 1
                    firstz = 12 * firstz
                Case 2
                    firstz = 0.3048 * firstz
                Case 3
                    firstz = 30.48 * firstz
                Case 4
                    firstz = 304.8 * firstz
            End Select
            sx = arlBaffleObject(Baffle_id).Sx
            sz = arlBaffleObject(Baffle_id).Sz
            ' sx and sz are not reset inside the loop, so copy k sits k+1 offsets from the source.
            ' For example, N=3 and dx=2 give Sx shifts of 2, 4 and 6.
            For i = 0 To N - 1
                sx = sx + returnUsingUnit(dx, arlBaffleObject(Baffle_id).SxUnit)
                sz = sz + returnUsingUnit(dz, arlBaffleObject(Baffle_id).SzUnit)
                ' If the text box still holds a name already in the list, it is replaced once with
                ' Baffle_ and baffle_count+1. The list is not scanned again after that.
                For j As Integer = 0 To arlBaffleObject.Count - 1
                    If Me.baffleName.Text = arlBaffleObject(j).name Then
                        Me.baffleName.Text = "Baffle_" & (Me.baffle_count + 1).ToString
                    End If
                Next
                Dim copyBaffle As New BaffleVO
                copyBaffle.name = Me.baffleName.Text
                copyBaffle.loc = arlBaffleObject(Baffle_id).loc
                copyBaffle.plane = arlBaffleObject(Baffle_id).plane
                copyBaffle.visibility = arlBaffleObject(Baffle_id).visibility
                copyBaffle.SxUnit = arlBaffleObject(Baffle_id).SxUnit
                copyBaffle.ExUnit = arlBaffleObject(Baffle_id).ExUnit
                copyBaffle.SyUnit = arlBaffleObject(Baffle_id).SyUnit
                copyBaffle.EyUnit = arlBaffleObject(Baffle_id).EyUnit
                copyBaffle.SzUnit = arlBaffleObject(Baffle_id).SzUnit
                copyBaffle.EzUnit = arlBaffleObject(Baffle_id).EzUnit

                copyBaffle.Sx = sx
                ' dy goes through returnUsingUnit, like dx and dz.
                copyBaffle.Sy = arlBaffleObject(Baffle_id).Sy + returnUsingUnit(dy, arlBaffleObject(Baffle_id).SyUnit)
                copyBaffle.Ey = arlBaffleObject(Baffle_id).Ey + returnUsingUnit(dy, arlBaffleObject(Baffle_id).EyUnit)
                ' When loc is 2, the copy keeps the source's end height, and only Sy takes the dy
                ' shift.
                If arlBaffleObject(Baffle_id).loc = 2 Then
                    copyBaffle.Ey = arlBaffleObject(Baffle_id).Ey
                End If

                copyBaffle.Sz = sz
                ' For plane 0, Ex is the shifted start plus the source's x extent, with both
                ' converted into ExUnit, and the copy is flat in z. Plane 1 does the same along z
                ' and is flat in x.
                If copyBaffle.plane = 0 Then
                    Dim copyFirstx, copyFirstz As Double
                    copyFirstx = returntofeetindex(firstx, copyBaffle.SxUnit)
                    copyFirstx = returnUsingUnit(copyFirstx, copyBaffle.ExUnit)
                    copyFirstz = returntofeetindex(sx, copyBaffle.SxUnit)
                    copyFirstz = returnUsingUnit(copyFirstz, copyBaffle.ExUnit)

                    copyBaffle.Ex = copyFirstz + copyFirstx
                    copyBaffle.Ez = sz
                ElseIf copyBaffle.plane = 1 Then
                    Dim copyFirstx, copyFirstz As Double
                    copyFirstx = returntofeetindex(firstz, copyBaffle.SzUnit)
                    copyFirstx = returnUsingUnit(copyFirstx, copyBaffle.EzUnit)
                    copyFirstz = returntofeetindex(sz, copyBaffle.SzUnit)
                    copyFirstz = returnUsingUnit(copyFirstz, copyBaffle.EzUnit)
                    copyBaffle.Ez = copyFirstz + copyFirstx
                    copyBaffle.Ex = sx
                ElseIf copyBaffle.plane = 2 Then
                    copyBaffle.Sy = arlBaffleObject(Baffle_id).sy
                    copyBaffle.Ey = arlBaffleObject(Baffle_id).Ey
                    copyBaffle.Sx = arlBaffleObject(Baffle_id).sx + 1
                    copyBaffle.Ex = arlBaffleObject(Baffle_id).Ex + 1
                    copyBaffle.Sz = arlBaffleObject(Baffle_id).Sz + 1
                    copyBaffle.Ez = arlBaffleObject(Baffle_id).Ez + 1
                End If

                copyBaffle.allowFlow = arlBaffleObject(Baffle_id).allowFlow

                copyBaffle.percentOpenArea = arlBaffleObject(Baffle_id).percentOpenArea
                copyBaffle.POAUnit = arlBaffleObject(Baffle_id).POAUnit
                copyBaffle.Fill = arlBaffleObject(Baffle_id).Fill
                copyBaffle.Visible = arlBaffleObject(Baffle_id).Visible
                copyBaffle.color = arlBaffleObject(Baffle_id).color
                Dim point1X, point2X, point1Y, point2Y As Double
                ' These checks read the edit panel's selectors, not copyBaffle's own loc and
                ' plane. On a matching combination they collapse the copy to zero depth in z or
                ' zero width in x.
                If editbaffleLocation.SelectedIndex() = 0 And editbafflePlane.SelectedIndex() = 0 Then
                    copyBaffle.Ez = copyBaffle.Sz
                End If
                If editbaffleLocation.SelectedIndex() = 0 And editbafflePlane.SelectedIndex() = 1 Then
                    copyBaffle.Ex = copyBaffle.Sx
                End If
                If editbaffleLocation.SelectedIndex() = 1 And editbafflePlane.SelectedIndex() = 0 Then
                    copyBaffle.Ez = copyBaffle.Sz
                End If
                If editbaffleLocation.SelectedIndex() = 1 And editbafflePlane.SelectedIndex() = 1 Then
                    copyBaffle.Ex = copyBaffle.Sx
                End If


                point1X = copyBaffle.Sx
                point2X = copyBaffle.Ex
                point1Y = copyBaffle.Sz
                point2Y = copyBaffle.Ez


                ' Each corner is converted to feet, shifted by the sdx or sdz origin in drawing
                ' units, snapped with axis index 0 for x or 2 for z, and then scaled by
                ' convertGraphLength into screen coordinates.
                point1X = snapToGrid(returntofeetindex(point1X, arlBaffleObject(Baffle_id).SxUnit) - sdx / convertGraphLength, 0)
                point2X = snapToGrid(returntofeetindex(point2X, arlBaffleObject(Baffle_id).ExUnit) - sdx / convertGraphLength, 0)
                point1Y = snapToGrid(returntofeetindex(point1Y, arlBaffleObject(Baffle_id).SzUnit) - sdz / convertGraphLength, 2)
                point2Y = snapToGrid(returntofeetindex(point2Y, arlBaffleObject(Baffle_id).EzUnit) - sdz / convertGraphLength, 2)
                point1X = point1X * convertGraphLength
                point2X = point2X * convertGraphLength
                point1Y = point1Y * convertGraphLength
                point2Y = point2Y * convertGraphLength
                createBaffleObject(point1X, point1Y, point2X, point2Y, copyBaffle.color, copyBaffle.name)
                ' The new record takes whatever gObject and sobject hold after createBaffleObject.
                ' Both are numbered with the current baffle_count.
                gObject.Count = baffle_count
                sobject.Count = baffle_count
                copyBaffle.baffleGraphicObject = gObject
                copyBaffle.bafflerecObject = sobject
                Dim selectObject As GraphicObject = copyBaffle.baffleGraphicObject
                ' Pat is reused for each copy, so it is cleared first. A zero width or height is
                ' widened to 3 so the test region is not empty.
                Pat.Reset()
                Dim width As Double = (returntofeetindex(copyBaffle.Ex, copyBaffle.ExUnit) - returntofeetindex(copyBaffle.Sx, copyBaffle.SxUnit)) * convertGraphLength
                Dim height As Double = (returntofeetindex(copyBaffle.Ez, copyBaffle.EzUnit) - returntofeetindex(copyBaffle.Sz, copyBaffle.SzUnit)) * convertGraphLength
                If width = 0.0 Then width = 3
                If height = 0.0 Then height = 3
                Pat.AddRectangle(New System.Drawing.Rectangle(CInt(selectObject.X), CInt(selectObject.Y), CInt(width), CInt(height)))
                Dim selectObjRegion As Region = New Region(Pat)
                Dim baffleHeight As Double = returntofeetindex(copyBaffle.Ey, copyBaffle.EyUnit)

                Dim roomHeight As Double
                ' With celReturn checked, the height allowed includes the return plenum on top of
                ' the room height.
                If Me.celReturn.Checked = False Then
                    roomHeight = returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)
                Else
                    roomHeight = (returnToFeet(objRoom.RoomHeight, objRoom.RoomHUnit)) + returntofeetindex(objRoom.RetPlenumhtinput, objRoom.RetPlenumhtunit)
                End If
                copyBaffle.flag = True
                ' The copy is added before the test so that, on failure, the last list entry is
                ' the one to delete.
                arlBaffleObject.Add(copyBaffle)
                ' Failure happens when the region meets another object, or when the baffle rises
                ' more than about 0.01% above the room height. For example, a room of 10 and a
                ' baffle of 10.01 give 0.000999, which fails. A baffle height of 0 gives negative
                ' infinity, so it passes the height check.
                If intersect(selectObjRegion, -1, -1, baffle_count, -1, -1, -1, -1, -1, copy_intersect) Or 1 - (roomHeight / baffleHeight) > 0.0001 Then
                    MsgBox("Object is either out of room or intersecting with other object, hence deleting the newly created Object", MsgBoxStyle.Information)
                    Me.DesignSurface1.DeleteObject(arlBaffleObject(arlBaffleObject.Count - 1).baffleGraphicObject)
                    Me.DesignSurface1.DeleteObject(arlBaffleObject(arlBaffleObject.Count - 1).bafflerecObject)
                    arlBaffleObject.RemoveAt(arlBaffleObject.Count - 1)
                    ' baffle_count still advances on failure. Exit For stops the remaining copies.
                    baffle_count = baffle_count + 1
                    Me.baffleName.Text = "Baffle_" & baffle_count.ToString
                    Me.DesignSurface1.SelectedObject = Nothing
                    Me.editPanel.Visible = False
                    Exit For
                End If 'End If For Intersection
                gObject.Count = baffle_count
                baffle_count = baffle_count + 1
                Me.baffleName.Text = "Baffle_" & baffle_count.ToString
                ' Each accepted copy becomes the selected object before the next pass.
                Me.DesignSurface1.SelectedObject = arlBaffleObject(arlBaffleObject.Count - 1).bafflerecObject
                editBaffleupdate()
            Next
        Catch ex As Exception
            ' Any exception ends the remaining copies and is reported in a message box. Copies
            ' already added stay in the list.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
