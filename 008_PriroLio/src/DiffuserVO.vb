''' <summary>
''' DiffuserVO holds a diffuser's start position along X and its box size. Each value has an Int32
''' unit code kept apart from it, and no conversion happens on set. Only one start coordinate is
''' stored.
''' </summary>
Public Class DiffuserVO
    ''' <summary>
    ''' Name starts as Nothing, and any string, including Nothing, is stored as given, so readers
    ''' get Nothing until it is set.
    ''' </summary>
    Private m_Name As String
    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            Me.m_Name = value
        End Set
    End Property
    ''' <summary>
    ''' StartX is read together with XUnit; changing one without the other changes what the number
    ''' means, since no conversion is done.
    ''' </summary>
    Private m_StartX As Double
    Public Property StartX() As Double
        Get
            Return Me.m_StartX
        End Get
        Set(ByVal value As Double)
            Me.m_StartX = value
        End Set
    End Property
    Private m_XUnit As Int32
    Public Property XUnit() As Int32
        Get
            Return Me.m_XUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_XUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Length, Width and Height are each stored apart from their unit code, and zero or negative
    ''' sizes are accepted without a check.
    ''' </summary>
    Private m_Length As Double
    Public Property Length() As Double
        Get
            Return Me.m_Length
        End Get
        Set(ByVal value As Double)
            Me.m_Length = value
        End Set
    End Property
    ''' <summary>
    ''' All four unit codes start at 0 on a new instance and accept any Int32, so a size set without
    ''' its unit reports unit 0.
    ''' </summary>
    Private m_LenUnit As Int32
    Public Property LenUnit() As Int32
        Get
            Return Me.m_LenUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_LenUnit = value
        End Set
    End Property
    Private m_Width As Double
    Public Property Width() As Double
        Get
            Return Me.m_Width
        End Get
        Set(ByVal value As Double)
            Me.m_Width = value
        End Set
    End Property
    Private m_WidUnit As Int32
    Public Property WidUnit() As Int32
        Get
            Return Me.m_WidUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_WidUnit = value
        End Set
    End Property
    Private m_Height As Double
    Public Property Height() As Double
        Get
            Return Me.m_Height
        End Get
        Set(ByVal value As Double)
            Me.m_Height = value
        End Set
    End Property
    Private m_HghUnit As Int32
    Public Property HghUnit() As Int32
        Get
            Return Me.m_HghUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_HghUnit = value
        End Set
    End Property
End Class
