''' <summary>
''' Stores a vertical flag and a plane number; the plane property takes and returns text, which is
''' converted to and from the Integer field.
''' </summary>
Public Class CylBlockVO

    Private m_vert As Boolean
    Private m_plane As Integer

    Public Property vert() As Boolean
        Get
            Return (m_vert)
        End Get
        Set(ByVal Value As Boolean)
            m_vert = Value
        End Set
    End Property
    Public Property plane() As String
        Get
            Return (m_plane)
        End Get
        Set(ByVal Value As String)
            m_plane = Value
        End Set
    End Property

End Class
