''' <summary>
''' Shares nine Integer fields project-wide; each reads 0 until some code assigns it.
''' </summary>
Module UnitModule
    Public ldUnit As Integer
    Public tmUnit As Integer
    Public frUnit As Integer
    Public cpUnit As Integer
    Public idQuant As Integer
    Public pwUnit As Integer
    Public presUnit As Integer
    Public velUnit As Integer
    Public tileszId As Integer
End Module
