''' <summary>
''' Holds a trial simulation name, its parent simulation name and two lists, one of cracks and one
''' named ArrSup. Both lists are created with the object, and their getters return that same list,
''' so callers can add items to it directly.
''' </summary>
Public Class ParaSimVO
    Dim m_TrialSimName As String
    Dim m_ParentSimName As String
    ''' <summary>
    ''' The lists begin empty, but a Set replaces the reference outright, so assigning Nothing makes
    ''' later reads return Nothing.
    ''' </summary>
    Dim m_ArrCracks As New ArrayList
    Dim m_ArrSup As New ArrayList

    Public Property TrialSimName() As String
        Get
            Return (m_TrialSimName)
        End Get
        Set(ByVal Value As String)
            m_TrialSimName = Value
        End Set
    End Property

    Public Property ParentSimName() As String
        Get
            Return (m_ParentSimName)
        End Get
        Set(ByVal Value As String)
            m_ParentSimName = Value
        End Set
    End Property

    Public Property ArrCracks() As ArrayList
        Get
            Return (m_ArrCracks)
        End Get
        Set(ByVal Value As ArrayList)
            m_ArrCracks = Value
        End Set
    End Property

    Public Property ArrSup() As ArrayList
        Get
            Return (m_ArrSup)
        End Get
        Set(ByVal Value As ArrayList)
            m_ArrSup = Value
        End Set
    End Property
End Class
