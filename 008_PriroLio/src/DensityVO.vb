''' <summary>
''' Holds a density value and a height value, each paired with an Integer unit code, plus a Boolean
''' method switch, as plain read/write properties with no validation or conversion.
''' </summary>
Public Class DensityVO

#Region " Variables Declarations "

    Private m_method As Boolean
    Private m_density As Double
    Private m_denunit As Integer
    Private m_height As Double
    Private m_hghunit As Integer

#End Region

#Region " Public Property Procedures "

    ''' <summary>
    ''' Only stored here; nothing in this class changes density or height based on it.
    ''' </summary>
    Public Property method() As Boolean
        Get
            Return m_method
        End Get
        Set(ByVal Value As Boolean)
            m_method = Value
        End Set
    End Property
    Public Property density() As Double
        Get
            Return m_density
        End Get
        Set(ByVal Value As Double)
            m_density = Value
        End Set
    End Property
    Public Property denunit() As Integer
        Get
            Return m_denunit
        End Get
        Set(ByVal Value As Integer)
            m_denunit = Value
        End Set
    End Property
    Public Property height() As Double
        Get
            Return m_height
        End Get
        Set(ByVal Value As Double)
            m_height = Value
        End Set
    End Property
    Public Property hghunit() As Integer
        Get
            Return m_hghunit
        End Get
        Set(ByVal Value As Integer)
            m_hghunit = Value
        End Set
    End Property

#End Region

End Class
