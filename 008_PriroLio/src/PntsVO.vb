''' <summary>
''' The saved form of one vertex of an irregular polygon block.
''' </summary>
Public Class PntsVO
End Class
