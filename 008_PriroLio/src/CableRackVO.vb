''' <summary>
''' Collects the data for a cable rack: a count, two Integer unit codes and a Boolean as plain
''' fields, plus six ArrayLists reached through indexed properties. Each indexed setter ignores its
''' index and appends the value, while each getter reads by position. Values must therefore be
''' assigned in order from index 0 for reads to match writes. Reading a negative index or one past
''' the end throws ArgumentOutOfRangeException from ArrayList.
''' </summary>
Public Class CableRackVO

#Region " Variables Declarations "

    Private m_num As Integer
    Private m_perflow As ArrayList = New ArrayList()
    Private m_lofcab As ArrayList = New ArrayList()
    Private m_wofcab As ArrayList = New ArrayList()
    Private m_lcu As Integer
    Private m_wcu As Integer
    Private m_cable As ArrayList = New ArrayList()
    Private m_indCable As Boolean
    Private m_coolscfm As ArrayList = New ArrayList()
    Private m_ctray As ArrayList = New ArrayList()

#End Region

#Region " Public Property Procedures "

    Public Property num() As Integer
        Get
            Return m_num
        End Get
        Set(ByVal Value As Integer)
            m_num = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so rack(i) reads perflow(i). Example: on a new rack, rack(3) = 1.5 stores
    ''' 1.5 at position 0; rack(0) then returns 1.5 and rack(3) throws.
    ''' </summary>
    Default Public Property perflow(ByVal index As Integer) As Double
        Get
            ' CType unboxes the stored Object; it succeeds because this setter only ever adds
            ' Double values.
            Return CType(m_perflow(index), Double)
        End Get
        Set(ByVal Value As Double)
            m_perflow.Add(Value)
        End Set

    End Property

    Public Property lofcab(ByVal index As Integer) As Double
        Get
            Return CType(m_lofcab(index), Double)
        End Get
        Set(ByVal Value As Double)
            m_lofcab.Add(Value)
        End Set
    End Property
    Public Property wofcab(ByVal index As Integer) As Double
        Get
            Return CType(m_wofcab(index), Double)
        End Get
        Set(ByVal Value As Double)
            m_wofcab.Add(Value)
        End Set
    End Property

    Public Property lcu() As Integer
        Get
            Return m_lcu
        End Get
        Set(ByVal Value As Integer)
            m_lcu = Value
        End Set
    End Property
    Public Property wcu() As Integer
        Get
            Return m_wcu
        End Get
        Set(ByVal Value As Integer)
            m_wcu = Value
        End Set
    End Property
    ''' <summary>
    ''' Same append-on-set rule as the Double lists, holding Boolean values instead.
    ''' </summary>
    Public Property cable(ByVal index As Integer) As Boolean
        Get
            Return CType(m_cable(index), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            m_cable.Add(Value)
        End Set
    End Property
    Public Property indCable() As Boolean
        Get
            Return m_indCable
        End Get
        Set(ByVal Value As Boolean)
            m_indCable = Value
        End Set
    End Property
    Public Property coolscfm(ByVal index As Integer) As Double
        Get
            Return CType(m_coolscfm(index), Double)
        End Get
        Set(ByVal Value As Double)
            m_coolscfm.Add(Value)
        End Set
    End Property
    Public Property ctray(ByVal index As Integer) As Double
        Get
            Return CType(m_ctray(index), Double)
        End Get
        Set(ByVal Value As Double)
            m_ctray.Add(Value)
        End Set
    End Property
#End Region
End Class
