Module AppDirModule
    Public AppDir As String
End Module
