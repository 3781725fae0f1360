Public Class YZcylInputVO
    Private m_cylyzplanexinput As Double
    Private m_cylyzplaneyinput As Double
    Private m_cylyzplanezinput As Double
    Private m_cylyzplanerinput As Double
    Private m_cylyzplanehinput As Double
    Private m_cylyzplanexunit As Double
    Private m_cylyzplaneyunit As Double
    Private m_cylyzplanezunit As Double
    Private m_cylyzplanerunit As Double
    Private m_cylyzplanehunit As Double

    Public Property cylyzplanexinput() As Double
        Get
            Return Me.m_cylyzplanexinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplanexinput = Value
        End Set
    End Property

    Public Property cylyzplaneyinput() As Double
        Get
            Return Me.m_cylyzplaneyinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplaneyinput = Value
        End Set
    End Property

    Public Property cylyzplanezinput() As Double
        Get
            Return Me.m_cylyzplanezinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplanezinput = Value
        End Set
    End Property

    Public Property cylyzplanerinput() As Double
        Get
            Return Me.m_cylyzplanerinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplanerinput = Value
        End Set
    End Property

    Public Property cylyzplanehinput() As Double
        Get
            Return Me.m_cylyzplanehinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplanehinput = Value
        End Set
    End Property

    Public Property cylyzplanexunit() As Double
        Get
            Return Me.m_cylyzplanexunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplanexunit = Value
        End Set
    End Property

    Public Property cylyzplaneyunit() As Double
        Get
            Return Me.m_cylyzplaneyunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplaneyunit = Value
        End Set
    End Property

    Public Property cylyzplanezunit() As Double
        Get
            Return Me.m_cylyzplanezunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplanezunit = Value
        End Set
    End Property

    Public Property cylyzplanerunit() As Double
        Get
            Return Me.m_cylyzplanerunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplanerunit = Value
        End Set
    End Property

    Public Property cylyzplanehunit() As Double
        Get
            Return Me.m_cylyzplanehunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylyzplanehunit = Value
        End Set
    End Property
End Class
