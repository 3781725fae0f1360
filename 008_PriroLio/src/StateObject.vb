''' <summary>
''' Bundles a socket with a byte buffer and a StringBuilder for gathering received text.
''' </summary>
Public Class StateObject

#Region " Variables Declarations  "

    Public workSocket As System.Net.Sockets.Socket = Nothing

    Public BufferSize As Integer = 32767
    Public buffer(32767) As Byte
    Public sb As New System.Text.StringBuilder

#End Region

End Class
