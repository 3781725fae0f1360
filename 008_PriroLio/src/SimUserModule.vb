''' <summary>
''' Shares String fields and an Integer flag project-wide; the strings stay Nothing and the flag
''' stays 0 until some code assigns them.
''' </summary>
Module SimUserModule
    Public userName As String
    Public userPasswd As String
    Public SimName As String
    Public SimLoc As String
    Public astr As String
    Public simRunFolder As String
    Public coolSimSetFolder As String
    Public tpstr As String
    Public fname1 As String
    Public fname2 As String
    Public fname3 As String
    Public LoginFlag As Integer
End Module
