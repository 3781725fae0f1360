Public Class XYcylInputVO
    Private m_cylxyplanexinput As Double
    Private m_cylxyplaneyinput As Double
    Private m_cylxyplanezinput As Double
    Private m_cylxyplanerinput As Double
    Private m_cylxyplanehinput As Double
    Private m_cylxyplanexunit As Double
    Private m_cylxyplaneyunit As Double
    Private m_cylxyplanezunit As Double
    Private m_cylxyplanerunit As Double
    Private m_cylxyplanehunit As Double
    
    Public Property cylxyplanexinput() As Double
        Get
            Return Me.m_cylxyplanexinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplanexinput = Value
        End Set
    End Property

    Public Property cylxyplaneyinput() As Double
        Get
            Return Me.m_cylxyplaneyinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplaneyinput = Value
        End Set
    End Property

    Public Property cylxyplanezinput() As Double
        Get
            Return Me.m_cylxyplanezinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplanezinput = Value
        End Set
    End Property

    Public Property cylxyplanerinput() As Double
        Get
            Return Me.m_cylxyplanerinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplanerinput = Value
        End Set
    End Property

    Public Property cylxyplanehinput() As Double
        Get
            Return Me.m_cylxyplanehinput
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplanehinput = Value
        End Set
    End Property

    Public Property cylxyplanexunit() As Double
        Get
            Return Me.m_cylxyplanexunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplanexunit = Value
        End Set
    End Property

    Public Property cylxyplaneyunit() As Double
        Get
            Return Me.m_cylxyplaneyunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplaneyunit = Value
        End Set
    End Property

    Public Property cylxyplanezunit() As Double
        Get
            Return Me.m_cylxyplanezunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplanezunit = Value
        End Set
    End Property

    Public Property cylxyplanerunit() As Double
        Get
            Return Me.m_cylxyplanerunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplanerunit = Value
        End Set
    End Property

    Public Property cylxyplanehunit() As Double
        Get
            Return Me.m_cylxyplanehunit
        End Get
        Set(ByVal Value As Double)
            Me.m_cylxyplanehunit = Value
        End Set
    End Property
End Class
