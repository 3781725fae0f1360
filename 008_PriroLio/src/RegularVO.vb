''' <summary>
''' Holds the values for a regular layout: a number, a start point given as X, Y and Z, and a length
''' and height, with an integer unit code for each start coordinate and each size. Every property
''' only stores and returns its private field, so no spacing, end point or conversion is worked out
''' here. Every field starts at 0 until a caller sets it.
''' </summary>
Public Class RegularVO


    ''' <summary>
    ''' num is a Double, so it can hold fractions such as 2.5; code that uses it as a count must
    ''' round it itself.
    ''' </summary>
    Private m_num As Double
    ''' <summary>
    ''' The start coordinates are stored independently and are not adjusted by length or height.
    ''' </summary>
    Private m_startX As Double
    Private m_StartY As Double
    Private m_startz As Double
    Private m_length As Double
    Private m_height As Double
    ''' <summary>
    ''' Unit codes for the start X, Y and Z in that order; they are not applied to the coordinates
    ''' here.
    ''' </summary>
    Private m_sXUnit As Integer
    Private m_sYUnit As Integer
    Private m_sZUnit As Integer
    ''' <summary>
    ''' Unit codes for length and height, each kept apart from the value it describes.
    ''' </summary>
    Private m_lUnit As Integer
    Private m_hUnit As Integer

    Public Property num() As Double
        Get
            Return (m_num)
        End Get
        Set(ByVal Value As Double)
            m_num = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the X start as stored; the parentheses in the getter do not change the value.
    ''' </summary>
    Public Property startX() As Double
        Get
            Return (m_startX)
        End Get
        Set(ByVal Value As Double)
            m_startX = Value
        End Set
    End Property

    Public Property StartY() As Double
        Get
            Return (m_StartY)
        End Get
        Set(ByVal Value As Double)
            m_StartY = Value
        End Set
    End Property

    Public Property startz() As Double
        Get
            Return (m_startz)
        End Get
        Set(ByVal Value As Double)
            m_startz = Value
        End Set
    End Property

    Public Property length() As Double
        Get
            Return (m_length)
        End Get
        Set(ByVal Value As Double)
            m_length = Value
        End Set
    End Property

    Public Property height() As Double
        Get
            Return (m_height)
        End Get
        Set(ByVal Value As Double)
            m_height = Value
        End Set
    End Property

    Public Property sXUnit() As Integer
        Get
            Return (m_sXUnit)
        End Get
        Set(ByVal Value As Integer)
            m_sXUnit = Value
        End Set
    End Property

    Public Property sYUnit() As Integer
        Get
            Return (m_sYUnit)
        End Get
        Set(ByVal Value As Integer)
            m_sYUnit = Value
        End Set
    End Property

    Public Property sZUnit() As Integer
        Get
            Return (m_sZUnit)
        End Get
        Set(ByVal Value As Integer)
            m_sZUnit = Value
        End Set
    End Property

    Public Property lUnit() As Integer
        Get
            Return (m_lUnit)
        End Get
        Set(ByVal Value As Integer)
            m_lUnit = Value
        End Set
    End Property

    Public Property hUnit() As Integer
        Get
            Return (m_hUnit)
        End Get
        Set(ByVal Value As Integer)
            m_hUnit = Value
        End Set
    End Property
End Class
