''' <summary>
''' Describes a set of inlets: a count, a length and width with unit codes, and four parallel lists
''' of z and x offsets with their unit codes. The four lists are created with the object, so they
''' are never Nothing at first. Their indexed properties read by position but, on assignment, ignore
''' the index and append, so offsets land in the order they are set.
''' </summary>
Public Class InletVO
    Dim m_num As Integer
    Dim m_len As Double
    Dim m_wid As Double
    Dim m_lunit As Integer
    Dim m_wunit As Integer
    ''' <summary>
    ''' Each list starts empty; num is not tied to any list's Count, so callers keep them in step.
    ''' </summary>
    Dim m_offz As New ArrayList
    Dim m_offzu As New ArrayList
    Dim m_offx As New ArrayList
    Dim m_offxu As New ArrayList

    Public Property num() As Integer
        Get
            Return m_num
        End Get
        Set(ByVal Value As Integer)
            m_num = Value
        End Set
    End Property
    Public Property len() As Double
        Get
            Return m_len
        End Get
        Set(ByVal Value As Double)
            m_len = Value
        End Set
    End Property
    Public Property wid() As Double
        Get
            Return m_wid
        End Get
        Set(ByVal Value As Double)
            m_wid = Value
        End Set
    End Property
    Public Property lunit() As Integer
        Get
            Return m_lunit
        End Get
        Set(ByVal Value As Integer)
            m_lunit = Value
        End Set
    End Property
    Public Property wunit() As Integer
        Get
            Return m_wunit
        End Get
        Set(ByVal Value As Integer)
            m_wunit = Value
        End Set
    End Property
    ''' <summary>
    ''' Default property, so inlet(i) reads offz(i); reading past Count throws an
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public Property offz(ByVal index As Integer) As Double
        Get
            Return m_offz(index)
        End Get
        Set(ByVal Value As Double)
            ' The index is ignored: on an empty list, inlet.offz(5) = 1.2 stores 1.2 at position
            ' 0, and a second assignment goes to position 1.
            m_offz.Add(Value)
        End Set
    End Property
    Public Property offzu(ByVal index As Integer) As Integer
        Get
            Return m_offzu(index)
        End Get
        Set(ByVal Value As Integer)
            m_offzu.Add(Value)
        End Set
    End Property
    ''' <summary>
    ''' Works like offz: the getter converts the stored Object back to Double, and the setter always
    ''' appends.
    ''' </summary>
    Public Property offx(ByVal index As Integer) As Double
        Get
            Return m_offx(index)
        End Get
        Set(ByVal Value As Double)
            m_offx.Add(Value)
        End Set
    End Property
    Public Property offxu(ByVal index As Integer) As Integer
        Get
            Return m_offxu(index)
        End Get
        Set(ByVal Value As Integer)
            m_offxu.Add(Value)
        End Set
    End Property

End Class
