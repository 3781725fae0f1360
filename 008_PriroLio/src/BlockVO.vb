''' <summary>
''' Stores the data for one block: its drawing objects, name, two location numbers, a type code,
''' links to a cuboid, cylinder or polygonal shape, heat and flow values with unit codes, colour and
''' fill settings, a drawn rectangle, three counts, two temperatures and a cfm value. Every member
''' is a private field behind a Get/Set property that stores and returns the value as given, with no
''' checks, conversions or events. Nothing here derives one value from another, so callers must keep
''' related members in step.
''' </summary>
Public Class BlockVO

    ''' <summary>
    ''' The graphic object drawn for the block; it stays Nothing until a caller assigns one, since
    ''' this class never creates or draws it.
    ''' </summary>
    Dim m_blockgraphicobject As GraphicObjects.GraphicObject

    Dim m_name As String
    ''' <summary>
    ''' loc and new_loc are separate integers, both 0 at first; setting one never changes the other,
    ''' so callers that move a block must update both themselves.
    ''' </summary>
    Dim m_loc As Integer
    Dim m_new_loc As Integer
    ''' <summary>
    ''' A plain integer code; nothing in this class ties it to which of cub, cyl or poly has been
    ''' assigned, so callers keep the code and the shape reference consistent.
    ''' </summary>
    Dim m_type As Integer
    ''' <summary>
    ''' The three shape references start as Nothing because none is created with New; reading a
    ''' member through cub, cyl or poly before it is assigned throws a NullReferenceException.
    ''' </summary>
    Dim m_cub As CuboidVO
    Dim m_cyl As CylinderVO
    Dim m_poly As PolygonalVO

    ''' <summary>
    ''' The heat value and its unit code are stored side by side with no conversion, so readers must
    ''' interpret heat through heatUnit.
    ''' </summary>
    Dim m_heat As Double 'added for storing data
    Dim m_heatUnit As Integer 'added for storing data

    ''added
    Dim m_color As Color
    ''' <summary>
    ''' fill, visible and visibility are independent booleans that all start False; setting one
    ''' leaves the others unchanged.
    ''' </summary>
    Dim m_fill As Boolean
    Dim m_visible As Boolean
    ''' <summary>
    ''' Position and size of the block as drawn, kept as doubles apart from the dimensions held in
    ''' the shape objects.
    ''' </summary>
    Dim m_x As Double
    Dim m_y As Double
    Dim m_len As Double
    Dim m_wid As Double
    Dim m_flag As Boolean
    Dim m_visibility As Boolean
    ''' <summary>
    ''' Three integer counts, one per axis, each starting at 0.
    ''' </summary>
    Dim m_x_cnt As Integer
    Dim m_y_cnt As Integer
    Dim m_z_cnt As Integer
    ''' <summary>
    ''' The flow value; its unit code m_flowUnit is read and written through the property named
    ''' NewProperty.
    ''' </summary>
    Dim m_flow As Double
    Dim m_flowUnit As Integer
    Dim m_in_temp As Double
    Dim m_out_temp As Double
    Dim m_bl_cfm As Double
    ''' <summary>
    ''' A second graphic object, separate from blockgraphicobject, that also stays Nothing until
    ''' assigned.
    ''' </summary>
    Dim m_textobject As GraphicObjects.GraphicObject

    Public Property blockgraphicobject() As GraphicObjects.GraphicObject
        Get
            Return m_blockgraphicobject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_blockgraphicobject = value
        End Set
    End Property

    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal Value As String)
            m_name = Value
        End Set
    End Property
    Public Property loc() As Integer
        Get
            Return m_loc
        End Get
        Set(ByVal Value As Integer)
            m_loc = Value
        End Set
    End Property
    Public Property new_loc() As Integer
        Get
            Return m_new_loc
        End Get
        Set(ByVal Value As Integer)
            m_new_loc = Value
        End Set
    End Property
    Public Property type() As Integer
        Get
            Return m_type
        End Get
        Set(ByVal Value As Integer)
            m_type = Value
        End Set
    End Property
    Public Property cub() As CuboidVO
        Get
            Return m_cub
        End Get
        Set(ByVal Value As CuboidVO)
            m_cub = Value
        End Set
    End Property
    Public Property cyl() As CylinderVO
        Get
            Return m_cyl
        End Get
        Set(ByVal Value As CylinderVO)
            m_cyl = Value
        End Set
    End Property

    Public Property poly() As PolygonalVO
        Get
            Return m_poly
        End Get
        Set(ByVal Value As PolygonalVO)
            m_poly = Value
        End Set
    End Property

    Public Property heat() As Double
        Get
            Return m_heat
        End Get
        Set(ByVal value As Double)
            m_heat = value
        End Set
    End Property
    Public Property heatUnit() As Integer
        Get
            Return m_heatUnit
        End Get
        Set(ByVal value As Integer)
            m_heatUnit = value
        End Set
    End Property

    ''added
    Public Property color() As Color
        Get
            Return m_color
        End Get
        Set(ByVal Value As Color)
            m_color = Value
        End Set
    End Property

    Public Property fill() As Boolean
        Get
            Return m_fill
        End Get
        Set(ByVal Value As Boolean)
            m_fill = Value
        End Set
    End Property

    Public Property visible() As Boolean
        Get
            Return m_visible
        End Get
        Set(ByVal Value As Boolean)
            m_visible = Value
        End Set
    End Property

    Public Property x() As Double
        Get
            Return m_x
        End Get
        Set(ByVal Value As Double)
            m_x = Value
        End Set
    End Property

    Public Property y() As Double
        Get
            Return m_y
        End Get
        Set(ByVal Value As Double)
            m_y = Value
        End Set
    End Property

    Public Property len() As Double
        Get
            Return m_len
        End Get
        Set(ByVal Value As Double)
            m_len = Value
        End Set
    End Property

    Public Property wid() As Double
        Get
            Return m_wid
        End Get
        Set(ByVal Value As Double)
            m_wid = Value
        End Set
    End Property

    Public Property flag() As Boolean
        Get
            Return m_flag
        End Get
        Set(ByVal Value As Boolean)
            m_flag = Value
        End Set
    End Property

    Public Property visibility() As Boolean
        Get
            Return m_visibility
        End Get
        Set(ByVal Value As Boolean)
            m_visibility = Value
        End Set
    End Property

    Public Property x_cnt() As Integer
        Get
            Return m_x_cnt
        End Get
        Set(ByVal Value As Integer)
            m_x_cnt = Value
        End Set
    End Property

    Public Property y_cnt() As Integer
        Get
            Return m_y_cnt
        End Get
        Set(ByVal Value As Integer)
            m_y_cnt = Value
        End Set
    End Property

    Public Property z_cnt() As Integer
        Get
            Return m_z_cnt
        End Get
        Set(ByVal Value As Integer)
            m_z_cnt = Value
        End Set
    End Property

    Public Property flow() As Double
        Get
            Return m_flow
        End Get
        Set(ByVal Value As Double)
            m_flow = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets m_flowUnit, the unit code that goes with flow.
    ''' </summary>
    Public Property NewProperty() As Integer
        Get
            Return m_flowUnit
        End Get
        Set(ByVal Value As Integer)
            m_flowUnit = Value
        End Set
    End Property

    Public Property in_temp() As Double
        Get
            Return m_in_temp
        End Get
        Set(ByVal Value As Double)
            m_in_temp = Value
        End Set
    End Property

    Public Property out_temp() As Double
        Get
            Return m_out_temp
        End Get
        Set(ByVal Value As Double)
            m_out_temp = Value
        End Set
    End Property

    Public Property bl_cfm() As Double
        Get
            Return m_bl_cfm
        End Get
        Set(ByVal Value As Double)
            m_bl_cfm = Value
        End Set
    End Property

    Public Property textobject() As GraphicObjects.GraphicObject
        Get
            Return m_textobject
        End Get
        Set(ByVal Value As GraphicObjects.GraphicObject)
            m_textobject = Value
        End Set
    End Property

End Class
