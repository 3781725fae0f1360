''' <summary>
''' Declares DuctInputForm as a class with no members or behavior of its own.
''' </summary>
Public Class DuctInputForm

End Class
