''' <summary>
''' Holds one room's settings as plain values: a layout number, a name, three dimensions and a
''' plenum height each paired with its own unit string, a display colour, fill and visibility flags,
''' a drawing region, raised-floor and return-plenum options, and tile offsets with integer unit
''' codes. Every property reads or writes its backing field directly, with no checks, conversions or
''' change events. Callers must therefore keep each measurement consistent with its unit themselves.
''' No constructor sets anything, so until assigned, numbers are zero, flags are False, strings and
''' Reg are Nothing, and the colour holds its type's default value.
''' </summary>
Public Class RoomVO
    Private m_roomLayout As Integer
    Private m_roomName As String
    ''' <summary>
    ''' Dimensions are stored as entered, not normalised, so RoomLength only has meaning together
    ''' with RoomLUnit, and likewise width with RoomWUnit, height with RoomHUnit and plenum height
    ''' with RoomPUnit.
    ''' </summary>
    Private m_roomLength As Double
    Private m_roomWidth As Double
    Private m_roomHeight As Double
    Private m_plenumHeight As Double
    Private m_roomLUnit As String
    ''' <summary>
    ''' The four dimension units are kept as strings, unlike the integer unit codes used for the
    ''' return plenum and tile offsets, and the class never checks what they contain.
    ''' </summary>
    Private m_roomWUnit As String
    Private m_roomHUnit As String
    Private m_roomPUnit As String
    Private m_roomcolor As Color
    Private m_IsroomFill As Boolean
    Private m_IsroomVisibility As Boolean
    ''' <summary>
    ''' Reg stores whatever Region reference it is given, and the class neither creates nor releases
    ''' it.
    ''' </summary>
    Private m_reg As Region
    Private m_raisedFloor As Boolean
    ''' <summary>
    ''' This is only a flag: the return plenum height and its unit code are separate fields and keep
    ''' their values even while the flag is False.
    ''' </summary>
    Private m_retplenum As Boolean
    Private m_retPlenumhtinput As Double
    Private m_retPlenumhtunit As Integer
    ''' <summary>
    ''' Each axis has its own unit code, so the x and z offsets may be given in different units and
    ''' must be converted separately.
    ''' </summary>
    Private m_tileoffsetx As Double
    Private m_tileoffsetz As Double
    Private m_tileoffsetxunit As Integer
    Private m_tileoffsetzunit As Integer

    ''' <summary>
    ''' Any integer is accepted, and the class gives no range or meaning to it.
    ''' </summary>
    Public Property RoomLayout() As Integer
        Get
            Return Me.m_roomLayout
        End Get
        Set(Value As Integer)
            Me.m_roomLayout = Value
        End Set
    End Property
    Public Property RoomName() As String
        Get
            Return Me.m_roomName
        End Get
        Set(Value As String)
            Me.m_roomName = Value
        End Set
    End Property
    Public Property RoomLength() As Double
        Get
            Return Me.m_roomLength
        End Get
        Set(Value As Double)
            Me.m_roomLength = Value
        End Set
    End Property
    Public Property RoomWidth() As Double
        Get
            Return Me.m_roomWidth
        End Get
        Set(Value As Double)
            Me.m_roomWidth = Value
        End Set
    End Property
    Public Property RoomHeight() As Double
        Get
            Return Me.m_roomHeight
        End Get
        Set(Value As Double)
            Me.m_roomHeight = Value
        End Set
    End Property
    Public Property PlenumHeight() As Double
        Get
            Return Me.m_plenumHeight
        End Get
        Set(Value As Double)
            Me.m_plenumHeight = Value
        End Set
    End Property
    Public Property RoomLUnit() As String
        Get
            Return Me.m_roomLUnit
        End Get
        Set(Value As String)
            Me.m_roomLUnit = Value
        End Set
    End Property
    Public Property RoomWUnit() As String
        Get
            Return Me.m_roomWUnit
        End Get
        Set(Value As String)
            Me.m_roomWUnit = Value
        End Set
    End Property
    Public Property RoomHUnit() As String
        Get
            Return Me.m_roomHUnit
        End Get
        Set(Value As String)
            Me.m_roomHUnit = Value
        End Set
    End Property
    Public Property RoomPUnit() As String
        Get
            Return Me.m_roomPUnit
        End Get
        Set(Value As String)
            Me.m_roomPUnit = Value
        End Set
    End Property
    Public Property Roomcolor() As Color
        Get
            Return Me.m_roomcolor
        End Get
        Set(Value As Color)
            Me.m_roomcolor = Value
        End Set
    End Property
    Public Property IsroomFill() As Boolean
        Get
            Return Me.m_IsroomFill
        End Get
        Set(Value As Boolean)
            Me.m_IsroomFill = Value
        End Set
    End Property
    Public Property IsroomVisibility() As Boolean
        Get
            Return Me.m_IsroomVisibility
        End Get
        Set(Value As Boolean)
            Me.m_IsroomVisibility = Value
        End Set
    End Property
    Public Property Reg() As Region
        Get
            Return Me.m_reg
        End Get
        Set(Value As Region)
            Me.m_reg = Value
        End Set
    End Property
    Public Property RaisedFloor() As Boolean
        Get
            Return Me.m_raisedFloor
        End Get
        Set(Value As Boolean)
            Me.m_raisedFloor = Value
        End Set
    End Property
    Public Property Retplenum() As Boolean
        Get
            Return Me.m_retplenum
        End Get
        Set(Value As Boolean)
            Me.m_retplenum = Value
        End Set
    End Property
    ''' <summary>
    ''' The value comes back exactly as it was set, and nothing here converts it using
    ''' RetPlenumhtunit.
    ''' </summary>
    Public Property RetPlenumhtinput() As Double
        Get
            Return Me.m_retPlenumhtinput
        End Get
        Set(Value As Double)
            Me.m_retPlenumhtinput = Value
        End Set
    End Property
    Public Property RetPlenumhtunit() As Integer
        Get
            Return Me.m_retPlenumhtunit
        End Get
        Set(Value As Integer)
            Me.m_retPlenumhtunit = Value
        End Set
    End Property
    ''' <summary>
    ''' Zero or negative offsets are accepted, and nothing here limits them.
    ''' </summary>
    Public Property Tileoffsetx() As Double
        Get
            Return Me.m_tileoffsetx
        End Get
        Set(Value As Double)
            Me.m_tileoffsetx = Value
        End Set
    End Property
    Public Property Tileoffsetz() As Double
        Get
            Return Me.m_tileoffsetz
        End Get
        Set(Value As Double)
            Me.m_tileoffsetz = Value
        End Set
    End Property
    Public Property Tileoffsetxunit() As Integer
        Get
            Return Me.m_tileoffsetxunit
        End Get
        Set(Value As Integer)
            Me.m_tileoffsetxunit = Value
        End Set
    End Property
    Public Property Tileoffsetzunit() As Integer
        Get
            Return Me.m_tileoffsetzunit
        End Get
        Set(Value As Integer)
            Me.m_tileoffsetzunit = Value
        End Set
    End Property
End Class
