''' <summary>
''' Describes one main duct: its name, length, width and height each with an integer unit code, a
''' direction string, a start point with unit codes, and flow, mass flow and temperature values.
''' Diffusers, sub-ducts, inline entries and points are held as untyped ArrayLists beside separate
''' count fields, and the first and last InlineCrackInfoVO references are held apart from the list.
''' All properties are plain field accessors. The class never creates the lists, so each is Nothing
''' until assigned, and it never updates a count when a list changes.
''' </summary>
Public Class MainDuctVO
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
    ''' Size values are raw Doubles. Each has its own Int32 unit code, and no conversion happens
    ''' here.
    ''' </summary>
    Private m_MainDuctLen As Double
    Public Property MainDuctLen() As Double
        Get
            Return Me.m_MainDuctLen
        End Get
        Set(ByVal value As Double)
            Me.m_MainDuctLen = value
        End Set
    End Property
    Private m_LenUnit As Int32
    Public Property LenUnit() As Int32
        Get
            Return Me.m_LenUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_LenUnit = value
        End Set
    End Property
    Private m_MainDuctWid As Double
    Public Property MainDuctWid() As Double
        Get
            Return Me.m_MainDuctWid
        End Get
        Set(ByVal value As Double)
            Me.m_MainDuctWid = value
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
    Private m_MainDuctHgh As Double
    Public Property MainDuctHgh() As Double
        Get
            Return Me.m_MainDuctHgh
        End Get
        Set(ByVal value As Double)
            Me.m_MainDuctHgh = value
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
    ''' <summary>
    ''' Direction string stored as given, with no check against a fixed set of values.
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
    ''' <summary>
    ''' The start point is kept as two Doubles, each with its own unit code. StartX = 5 with
    ''' StartXUnit = 2 stores exactly those two numbers.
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
    Private m_StartXUnit As Int32
    Public Property StartXUnit() As Int32
        Get
            Return Me.m_StartXUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_StartXUnit = value
        End Set
    End Property
    Private m_StartY As Double
    Public Property StartY() As Double
        Get
            Return Me.m_StartY
        End Get
        Set(ByVal value As Double)
            Me.m_StartY = value
        End Set
    End Property
    Private m_StartYUnit As Int32
    Public Property StartYUnit() As Int32
        Get
            Return Me.m_StartYUnit
        End Get
        Set(ByVal value As Int32)
            Me.m_StartYUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Stored separately from ArrDiffOnMain. Adding to or removing from that list does not change
    ''' this number, so the caller must keep the two in step.
    ''' </summary>
    Private m_DiffuserCountOnMain As Int32
    Public Property DiffuserCountOnMain() As Int32
        Get
            Return Me.m_DiffuserCountOnMain
        End Get
        Set(ByVal value As Int32)
            Me.m_DiffuserCountOnMain = value
        End Set
    End Property
    ''' <summary>
    ''' The list reference is stored as passed, so the caller and this object share one list. Its
    ''' elements are Object and must be cast by whoever reads them.
    ''' </summary>
    Private m_ArrDiffOnMain As ArrayList
    Public Property ArrDiffOnMain() As ArrayList
        Get
            Return Me.m_ArrDiffOnMain
        End Get
        Set(ByVal value As ArrayList)
            Me.m_ArrDiffOnMain = value
        End Set
    End Property
    ''' <summary>
    ''' Count kept apart from ArrSubDuct. Nothing here checks that it equals ArrSubDuct.Count.
    ''' </summary>
    Private m_SubDuct_Count As Int32
    Public Property SubDuct_Count() As Int32
        Get
            Return Me.m_SubDuct_Count
        End Get
        Set(ByVal value As Int32)
            Me.m_SubDuct_Count = value
        End Set
    End Property
    Private m_ArrSubDuct As ArrayList
    Public Property ArrSubDuct() As ArrayList
        Get
            Return Me.m_ArrSubDuct
        End Get
        Set(ByVal value As ArrayList)
            Me.m_ArrSubDuct = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing until assigned. Code that iterates it must check for Nothing first.
    ''' </summary>
    Private m_ArrInlineCrackInfo As ArrayList
    Public Property ArrInlineCrackInfo() As ArrayList
        Get
            Return Me.m_ArrInlineCrackInfo
        End Get
        Set(ByVal value As ArrayList)
            Me.m_ArrInlineCrackInfo = value
        End Set
    End Property
    ''' <summary>
    ''' FirstCRAC and LasttCRAC are stored independently of ArrInlineCrackInfo. They are not read
    ''' from its first and last elements, so they can disagree with the list unless the caller sets
    ''' all three together.
    ''' </summary>
    Private m_FirstCRAC As InlineCrackInfoVO
    Public Property FirstCRAC() As InlineCrackInfoVO
        Get
            Return Me.m_FirstCRAC
        End Get
        Set(ByVal value As InlineCrackInfoVO)
            Me.m_FirstCRAC = value
        End Set
    End Property
    Private m_LasttCRAC As InlineCrackInfoVO
    Public Property LasttCRAC() As InlineCrackInfoVO
        Get
            Return Me.m_LasttCRAC
        End Get
        Set(ByVal value As InlineCrackInfoVO)
            Me.m_LasttCRAC = value
        End Set
    End Property
    ''' <summary>
    ''' Int32 marker with default 0 and no meaning assigned in this class.
    ''' </summary>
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
    ''' Flowrate and MassFlowrate are separate Doubles. Neither is computed from the other or from
    ''' Temperature.
    ''' </summary>
    Private m_Flowrate As Double
    Public Property Flowrate() As Double
        Get
            Return Me.m_Flowrate
        End Get
        Set(ByVal value As Double)
            Me.m_Flowrate = value
        End Set
    End Property
    Private m_MassFlowrate As Double
    Public Property MassFlowrate() As Double
        Get
            Return Me.m_MassFlowrate
        End Get
        Set(ByVal value As Double)
            Me.m_MassFlowrate = value
        End Set
    End Property
    Private m_Temperature As Double
    Public Property Temperature() As Double
        Get
            Return Me.m_Temperature
        End Get
        Set(ByVal value As Double)
            Me.m_Temperature = value
        End Set
    End Property
    ''' <summary>
    ''' Holds point entries of any type. The element type is fixed only by the code that fills the
    ''' list.
    ''' </summary>
    Private m_Points As ArrayList
    Public Property Points() As ArrayList
        Get
            Return Me.m_Points
        End Get
        Set(ByVal value As ArrayList)
            Me.m_Points = value
        End Set
    End Property
    ''' <summary>
    ''' Separate from Points.Count and not updated when Points changes.
    ''' </summary>
    Private m_PointCount As Int32
    Public Property PointCount() As Int32
        Get
            Return Me.m_PointCount
        End Get
        Set(ByVal value As Int32)
            Me.m_PointCount = value
        End Set
    End Property

    ''' <summary>
    ''' Int32 marker with default 0, stored as given.
    ''' </summary>
    Private m_ExtremeFlag As Int32
    Public Property ExtremeFlag() As Int32
        Get
            Return Me.m_ExtremeFlag
        End Get
        Set(ByVal value As Int32)
            Me.m_ExtremeFlag = value
        End Set
    End Property
End Class
