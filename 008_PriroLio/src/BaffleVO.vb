''' <summary>
''' Holds the settings of one baffle as plain read/write properties over private fields. These are a
''' name, integer loc and plane values, six Double coordinates each paired with an Integer unit
''' code, flow and open-area settings, drawing state, three counts and two graphic objects. No
''' property validates, converts or raises a change notice, so every setter simply overwrites its
''' field. Callers must keep each value consistent with its unit code themselves. Visible and
''' visibility are separate fields, so setting one never changes the other.
''' </summary>
Public Class BaffleVO

#Region " Variable Declarations "

        Private m_name As String = name
        Private m_loc As Integer= loc
        Private m_plane As Integer= plane
        ''' <summary>
        ''' Sx through Ez are bare Doubles. The unit of each is the code in the matching ...Unit
        ''' field below (Sx with SxUnit, Ex with ExUnit and so on), and this class never converts
        ''' between units.
        ''' </summary>
        Private m_Sx As Double= Sx
        Private m_Ex As Double= Ex
        Private m_Sy As Double= Sy
        Private m_Ey As Double= Ey
        Private m_Sz As Double= Sz
        Private m_Ez As Double= Ez
        ''' <summary>
        ''' Unit codes are stored exactly as given; no member checks them against a set of allowed
        ''' values, so an unknown code is kept silently.
        ''' </summary>
        Private m_SxUnit As Integer= SxUnit
        Private m_SyUnit As Integer= SyUnit
        Private m_SzUnit As Integer= SzUnit
        Private m_ExUnit As Integer= ExUnit
        Private m_EyUnit As Integer= EyUnit
        Private m_EzUnit As Integer= EzUnit
        ''' <summary>
        ''' Stored only; nothing in this class reads allowFlow to change percentOpenArea or any
        ''' other field.
        ''' </summary>
        Private m_allowFlow As Boolean= allowFlow
        ''' <summary>
        ''' Paired with m_POAUnit; any Double is accepted, including negative or very large values,
        ''' since the setter performs no range check.
        ''' </summary>
        Private m_percentOpenArea As Double= percentOpenArea
        Private m_POAUnit As Integer= POAUnit
        ''' <summary>
        ''' System.Drawing.Color is a structure, so the baffle keeps its own copy and later changes
        ''' to the caller's variable do not reach it.
        ''' </summary>
        Private m_color As System.Drawing.Color = color
        Private m_Fill As Boolean= Fill
        Private m_Visible As Boolean= Visible
        ''' <summary>
        ''' Two distinct graphic-object slots; the class neither creates nor disposes them, so the
        ''' code that draws the baffle must set them.
        ''' </summary>
        Private m_baffleGraphicObject As GraphicObjects.GraphicObject= baffleGraphicObject
        Private m_bafflerecObject As GraphicObjects.GraphicObject = bafflerecObject
        ''' <summary>
        ''' flag is a plain Boolean with no behaviour attached here; its effect depends entirely on
        ''' the code that sets and reads it.
        ''' </summary>
        Private m_flag As Boolean= flag
        Private m_visibility As Boolean= visibility
        ''' <summary>
        ''' Counts along x, y and z kept apart from the coordinates; changing Sx through Ez does not
        ''' recompute them.
        ''' </summary>
        Private m_x_cnt As Integer = x_cnt
        Private m_y_cnt As Integer = y_cnt
        Private m_z_cnt As Integer = z_cnt

#End Region

#Region " Public Property Procedures  "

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
        Public Property plane() As Integer
            Get
                Return m_plane
            End Get
            Set(ByVal Value As Integer)
                m_plane = Value
            End Set
        End Property
        ''' <summary>
        ''' Setting Sx leaves SxUnit untouched, so a caller entering a value in a different unit
        ''' must also set SxUnit; the same holds for every coordinate property.
        ''' </summary>
        Public Property Sx() As Double
            Get
                Return m_Sx
            End Get
            Set(ByVal Value As Double)
                m_Sx = Value
            End Set
        End Property
        Public Property Ex() As Double
            Get
                Return m_Ex
            End Get
            Set(ByVal Value As Double)
                m_Ex = Value
            End Set
        End Property
        Public Property Sy() As Double
            Get
                Return m_Sy
            End Get
            Set(ByVal Value As Double)
                m_Sy = Value
            End Set
        End Property
        Public Property Ey() As Double
            Get
                Return m_Ey
            End Get
            Set(ByVal Value As Double)
                m_Ey = Value
            End Set
        End Property
        Public Property Sz() As Double
            Get
                Return m_Sz
            End Get
            Set(ByVal Value As Double)
                m_Sz = Value
            End Set
        End Property
        Public Property Ez() As Double
            Get
                Return m_Ez
            End Get
            Set(ByVal Value As Double)
                m_Ez = Value
            End Set
        End Property
        Public Property SxUnit() As Integer
            Get
                Return m_SxUnit
            End Get
            Set(ByVal Value As Integer)
                m_SxUnit = Value
            End Set
        End Property
        Public Property SyUnit() As Integer
            Get
                Return m_SyUnit
            End Get
            Set(ByVal Value As Integer)
                m_SyUnit = Value
            End Set
        End Property
        Public Property SzUnit() As Integer
            Get
                Return m_SzUnit
            End Get
            Set(ByVal Value As Integer)
                m_SzUnit = Value
            End Set
        End Property
        Public Property ExUnit() As Integer
            Get
                Return m_ExUnit
            End Get
            Set(ByVal Value As Integer)
                m_ExUnit = Value
            End Set
        End Property
        Public Property EyUnit() As Integer
            Get
                Return m_EyUnit
            End Get
            Set(ByVal Value As Integer)
                m_EyUnit = Value
            End Set
        End Property
        Public Property EzUnit() As Integer
            Get
                Return m_EzUnit
            End Get
            Set(ByVal Value As Integer)
                m_EzUnit = Value
            End Set
        End Property
        Public Property allowFlow() As Boolean
            Get
                Return m_allowFlow
            End Get
            Set(ByVal Value As Boolean)
                m_allowFlow = Value
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the raw number; interpret it only together with POAUnit.
        ''' </summary>
        Public Property percentOpenArea() As Double
            Get
                Return m_percentOpenArea
            End Get
            Set(ByVal Value As Double)
                m_percentOpenArea = Value
            End Set
        End Property
        Public Property POAUnit() As Integer
            Get
                Return m_POAUnit
            End Get
            Set(ByVal Value As Integer)
                m_POAUnit = Value
            End Set
        End Property
        ''' <summary>
        ''' Get returns a copy of the stored Color, so changing the returned value does not alter
        ''' the baffle until it is assigned back.
        ''' </summary>
        Public Property color() As system.Drawing.Color
            Get
                Return m_color
            End Get
            Set(ByVal Value As system.Drawing.color)
                m_color = Value
            End Set
        End Property
        Public Property Fill() As Boolean
            Get
                Return m_Fill
            End Get
            Set(ByVal Value As Boolean)
                m_Fill = Value
            End Set
        End Property
        ''' <summary>
        ''' Visible and visibility are two independent fields; code that toggles one must update the
        ''' other itself if both are meant to agree.
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal Value As Boolean)
                m_Visible = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns whatever was last assigned, or Nothing if no object has been set.
        ''' </summary>
        Public Property baffleGraphicObject() As GraphicObjects.GraphicObject
            Get
                Return m_baffleGraphicObject
            End Get
            Set(ByVal Value As GraphicObjects.GraphicObject)
                m_baffleGraphicObject = Value
            End Set
        End Property
        Public Property bafflerecObject() As GraphicObjects.GraphicObject
            Get
                Return m_bafflerecObject
            End Get
            Set(ByVal Value As GraphicObjects.GraphicObject)
                m_bafflerecObject = Value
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
        ''' <summary>
        ''' No setter checks for negative values, so any Integer is stored.
        ''' </summary>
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


#End Region

End Class
