Imports Microsoft.Win32

''' <summary>
''' Writes values under a registry root key.
''' </summary>
Public Class CReg
    ''' <summary>
    ''' Exposes the current user's registry hive as a root that callers can pass to WriteValue.
    ''' </summary>
    Public ReadOnly Property HKeyCurrentUser() As RegistryKey
        Get
            Return Registry.CurrentUser
        End Get
    End Property

    ''' <summary>
    ''' Opens subKey under root, creating it if absent, then stores value under name; returns False
    ''' only when CreateSubKey returns Nothing.
    ''' </summary>
    Public Function WriteValue(ByVal root As RegistryKey, ByVal subKey As String, ByVal name As String, ByVal value As Object) As Boolean
        Dim key As RegistryKey = root.CreateSubKey(subKey)
        If key Is Nothing Then
            Return False
        End If
        key.SetValue(name, value)
        ' Releases the key handle once the value is set.
        key.Close()
        Return True
    End Function
End Class
