''' <summary>
''' Shares two Double values and their Integer companion fields across the whole project.
''' </summary>
Module RoomTempModule
    Public AdroomTemp As Double
    Public AdroomTempUnit As Integer
    Public WallRes As Double
    Public wallResUnit As Integer
End Module
