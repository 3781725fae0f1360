Public Class XDVUnitVO
    Private m_sx As Double
    Private m_sy As Double
    Private m_sz As Double
    Private m_loc As Integer
    Private m_sxunit As Integer
    Private m_syunit As Integer
    Private m_szunit As Integer
    Private m_stacked As Boolean
    Private m_stackobject As GraphicObjects.GraphicObject
    Dim m_rtTemp As New ArrayList
    Dim m_spTemp As New ArrayList
    Dim m_mass_rate As New ArrayList
    Dim m_flux As New ArrayList

    Public Property sx() As Double
        Get
            Return Me.m_sx
        End Get
        Set(ByVal Value As Double)
            Me.m_sx = Value
        End Set
    End Property

    Public Property sy() As Double
        Get
            Return Me.m_sy
        End Get
        Set(ByVal Value As Double)
            Me.m_sy = Value
        End Set
    End Property

    Public Property sz() As Double
        Get
            Return Me.m_sz
        End Get
        Set(ByVal Value As Double)
            Me.m_sz = Value
        End Set
    End Property

    Public Property loc() As Integer
        Get
            Return Me.m_loc
        End Get
        Set(ByVal Value As Integer)
            Me.m_loc = Value
        End Set
    End Property

    Public Property sxunit() As Integer
        Get
            Return Me.m_sxunit
        End Get
        Set(ByVal Value As Integer)
            Me.m_sxunit = Value
        End Set
    End Property

    Public Property syunit() As Integer
        Get
            Return Me.m_syunit
        End Get
        Set(ByVal Value As Integer)
            Me.m_syunit = Value
        End Set
    End Property

    Public Property szunit() As Integer
        Get
            Return Me.m_szunit
        End Get
        Set(ByVal Value As Integer)
            Me.m_szunit = Value
        End Set
    End Property

    Public Property stacked() As Boolean
        Get
            Return Me.m_stacked
        End Get
        Set(ByVal Value As Boolean)
            Me.m_stacked = Value
        End Set
    End Property

    Public Property stackobject() As GraphicObjects.GraphicObject
        Get
            Return Me.m_stackobject
        End Get
        Set(ByVal Value As GraphicObjects.GraphicObject)
            Me.m_stackobject = Value
        End Set
    End Property

    Default Public Property rtTemp(ByVal index As Integer) As Double
        Get
            Return m_rtTemp(index)
        End Get
        Set(ByVal Value As Double)
            m_rtTemp.Add(Value)
        End Set
    End Property

    Public Property spTemp(ByVal index As Integer) As Double
        Get
            Return m_spTemp(index)
        End Get
        Set(ByVal Value As Double)
            m_spTemp.Add(Value)
        End Set
    End Property

    Public Property mass_rate(ByVal index As Integer) As Double
        Get
            Return m_mass_rate(index)
        End Get
        Set(ByVal Value As Double)
            m_mass_rate.Add(Value)
        End Set
    End Property

    Public Property flux(ByVal index As Integer) As Double
        Get
            Return m_flux(index)
        End Get
        Set(ByVal Value As Double)
            m_flux.Add(Value)
        End Set
    End Property
End Class
