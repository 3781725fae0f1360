''' <summary>
''' InlineCrackInfoVO holds one inline cooling unit: ID, name, box size, start X and Z, a copy of
''' the room size, flow and temperature. Sizes and positions each carry an Int32 unit code that is
''' never applied on set.
''' </summary>
Public Class InlineCrackInfoVO
    ''' <summary>
    ''' CrackID starts at 0, and nothing here keeps IDs unique across instances, so two units can
    ''' share an ID.
    ''' </summary>
    Private m_CrackID As Int32
    Public Property CrackID() As Int32
        Get
            Return Me.m_CrackID
        End Get
        Set(ByVal value As Int32)
            Me.m_CrackID = value
        End Set
    End Property
    ''' <summary>
    ''' CrackName starts as Nothing until it is set.
    ''' </summary>
    Private m_CrackName As String
    Public Property CrackName() As String
        Get
            Return Me.m_CrackName
        End Get
        Set(ByVal value As String)
            Me.m_CrackName = value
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
    ''' <summary>
    ''' The unit fields here are named HUnit, WUnit and LUnit, while DiffuserVO uses HghUnit,
    ''' WidUnit and LenUnit, so code copying between the two classes must pair them by hand.
    ''' </summary>
    Private m_HUnit As Int32
    Public Property HUnit() As Int32
        Get
            Return Me.m_HUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_HUnit = value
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
    Private m_WUnit As Int32
    Public Property WUnit() As Int32
        Get
            Return Me.m_WUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_WUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Height, Width and Length accept zero or negative values without a check.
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
    Private m_LUnit As Int32
    Public Property LUnit() As Int32
        Get
            Return Me.m_LUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_LUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Only X and Z start coordinates are stored. StartX pairs with UnitX, and StartZ pairs with
    ''' UnitZ.
    ''' </summary>
    Private m_StartX As Double
    ''' <summary>
    ''' Nothing here checks that StartX or StartZ plus the box size stays within the room values,
    ''' nor that UnitX matches the unit codes of the room dimensions.
    ''' </summary>
    Public Property StartX() As Double
        Get
            Return Me.m_StartX
        End Get
        Set(ByVal value As Double)
            Me.m_StartX = value
        End Set
    End Property
    ''' <summary>
    ''' UnitX and UnitZ are separate codes, so StartX and StartZ can be held in different units.
    ''' </summary>
    Private m_UnitX As Int32
    Public Property UnitX() As Int32
        Get
            Return Me.m_UnitX
        End Get
        Set(ByVal value As Int32)
            Me.m_UnitX = value
        End Set
    End Property
    Private m_StartZ As Double
    Public Property StartZ() As Double
        Get
            Return Me.m_StartZ
        End Get
        Set(ByVal value As Double)
            Me.m_StartZ = value
        End Set
    End Property
    Private m_UnitZ As Int32
    Public Property UnitZ() As Int32
        Get
            Return Me.m_UnitZ
        End Get
        Set(ByVal value As Int32)
            Me.m_UnitZ = value
        End Set
    End Property
    ''' <summary>
    ''' Selected is an Int32 rather than a Boolean, so any integer is accepted; a new instance
    ''' starts at 0.
    ''' </summary>
    Private m_Selected As Int32
    Public Property Selected() As Int32
        Get
            Return Me.m_Selected
        End Get
        Set(ByVal value As Int32)
            Me.m_Selected = value
        End Set
    End Property
    ''' <summary>
    ''' The room size is held per instance. Nothing here keeps the copies on several instances equal
    ''' to each other.
    ''' </summary>
    Private m_RoomLen As Double
    Public Property RoomLen() As Double
        Get
            Return Me.m_RoomLen
        End Get
        Set(ByVal value As Double)
            Me.m_RoomLen = value
        End Set
    End Property
    ''' <summary>
    ''' Each room value has its own unit code, and RoomLenUnit, RoomWidUnit and RoomHghUnit may
    ''' differ from each other and from the box size unit codes, since no conversion is done on set.
    ''' </summary>
    Private m_RoomLenUnit As Int32
    Public Property RoomLenUnit() As Int32
        Get
            Return Me.m_RoomLenUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_RoomLenUnit = value
        End Set
    End Property
    Private m_RoomWid As Double
    Public Property RoomWid() As Double
        Get
            Return Me.m_RoomWid
        End Get
        Set(ByVal value As Double)
            Me.m_RoomWid = value
        End Set
    End Property
    Private m_RoomWidUnit As Int32
    Public Property RoomWidUnit() As Int32
        Get
            Return Me.m_RoomWidUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_RoomWidUnit = value
        End Set
    End Property
    Private m_RoomHgh As Double
    Public Property RoomHgh() As Double
        Get
            Return Me.m_RoomHgh
        End Get
        Set(ByVal value As Double)
            Me.m_RoomHgh = value
        End Set
    End Property
    Private m_RoomHghUnit As Int32
    Public Property RoomHghUnit() As Int32
        Get
            Return Me.m_RoomHghUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_RoomHghUnit = value
        End Set
    End Property
    ''' <summary>
    ''' FlowRate and Temprature have no unit fields, unlike the dimensions.
    ''' </summary>
    Private m_FlowRate As Double
    ''' <summary>
    ''' FlowRate is stored as given; negative values are not rejected.
    ''' </summary>
    Public Property FlowRate() As Double
        Get
            Return Me.m_FlowRate
        End Get
        Set(ByVal value As Double)
            Me.m_FlowRate = value
        End Set
    End Property
    ''' <summary>
    ''' Temprature keeps this spelling as the public property name, so code that refers to it by
    ''' name must use it as written; any Double, including a negative value or NaN, is accepted.
    ''' </summary>
    Private m_Temprature As Double
    Public Property Temprature() As Double
        Get
            Return Me.m_Temprature
        End Get
        Set(ByVal value As Double)
            Me.m_Temprature = value
        End Set
    End Property
    ''' <summary>
    ''' Frist and DuctFlag are Int32 with default 0, and no range of values is enforced on set.
    ''' </summary>
    Private m_Frist As Int32
    Public Property Frist() As Int32
        Get
            Return Me.m_Frist
        End Get
        Set(ByVal value As Int32)
            Me.m_Frist = value
        End Set
    End Property
    Private m_DuctFlag As Int32
    Public Property DuctFlag() As Int32
        Get
            Return Me.m_DuctFlag
        End Get
        Set(ByVal value As Int32)
            Me.m_DuctFlag = value
        End Set
    End Property
    ''' <summary>
    ''' Direction starts as Nothing and accepts any text; no set of allowed values is checked here.
    ''' </summary>
    Private m_Direction As String
    Public Property Direction() As String
        Get
            Return Me.m_Direction
        End Get
        Set(ByVal value As String)
            Me.m_Direction = value
        End Set
    End Property
End Class
