''' <summary>
''' The saved form of a polygon block's shape.
''' </summary>
Public Class PolygonalVO
End Class
