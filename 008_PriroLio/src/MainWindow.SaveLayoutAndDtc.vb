' Writes the design surface to a file whose name comes from f2name, then, unless run2 is set,
' calls SaveTheDtc with f2name itself. Before saving, each dummy object still on the surface is
' deleted. run2 is cleared afterwards, so it suppresses SaveTheDtc for one save only.
Imports System.IO.Ports
Imports Welvoro.Threading
Imports Welvoro.IO
Imports System.Drawing.Drawing2D
Imports PriroLio.GraphicObjects
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set elsewhere in MainWindow; save3file deletes it from DesignSurface1 and sets it to Nothing
    ''' before saving.
    ''' </summary>
    Dim dummytile2 As GraphicObject

    Public Sub save3file()
        ' Each deleted object's field is set to Nothing, so a repeated call skips it and the
        ' object is gone from the surface before SaveToFile runs.
        If Not (dummyblock Is Nothing) Then
            DesignSurface1.DeleteObject(dummyblock)
            dummyblock = Nothing
        End If
        If Not (dummytile1 Is Nothing) Then
            DesignSurface1.DeleteObject(dummytile1)
            dummytile1 = Nothing
        End If
        If Not (dummytile2 Is Nothing) Then
            DesignSurface1.DeleteObject(dummytile2)
            dummytile2 = Nothing
        End If
        If Not (dummyrack1 Is Nothing) Then
            DesignSurface1.DeleteObject(dummyrack1)
            dummyrack1 = Nothing
        End If
        If Not (dummyrack2 Is Nothing) Then
            DesignSurface1.DeleteObject(dummyrack2)
            dummyrack2 = Nothing
        End If
        If Not (dummysupcool1 Is Nothing) Then
            DesignSurface1.DeleteObject(dummysupcool1)
            dummysupcool1 = Nothing
        End If

        Dim obj As GraphicObject
        Dim invariant As Globalization.NumberFormatInfo = New Globalization.NumberFormatInfo
        invariant.NumberDecimalSeparator = "."

        Dim enumerator As GraphicObjectCollection.GraphicObjectEnumerator = DesignSurface1.drawingObjects.GetEnumerator()

        While enumerator.MoveNext()
            obj = enumerator.Current
        End While
        Dim FILE_NAME2 As String

        Dim FILE_NAME3 As String

        FILE_NAME3 = f3name
        ' Cuts the last three characters from f2name, then appends "gds". For
        ' example, f2name "lay.abc" (7 characters) becomes "lay.gds". Throws
        ' if f2name has fewer than 3 characters.
        FILE_NAME2 = f2name.Remove(f2name.Length - 3, 3) + "gds"

        DesignSurface1.SaveToFile(FILE_NAME2)
        ' run2 works as a one-shot switch: when True only the surface file is written, and it is
        ' reset to False either way.
        If Not run2 Then
            SaveTheDtc(f2name)
        End If
        run2 = False
    End Sub


End Class
