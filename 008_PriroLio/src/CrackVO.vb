''' <summary>
''' Holds the state of one item as plain properties: a name, a position and size with an integer
''' unit code beside each measured value, flow and thermal figures, display switches, and references
''' to several GraphicObjects.GraphicObject shapes, a Region, inlet and outlet objects, a
''' performance curve and a CoolTypeVO. Every property reads and writes its own private field with
''' no checks or events, so the class enforces no relation between values and callers must keep them
''' consistent. Reference-typed members start as Nothing and are shared, not copied, with whoever
''' assigned them.
''' </summary>
Public Class CrackVO
    ''' <summary>
    ''' Reference to a drawable shape. It is Nothing until a caller assigns one, so drawing code
    ''' must check before use. The setter keeps the same instance the caller passed.
    ''' </summary>
    Private m_crackGraphicObject As GraphicObjects.GraphicObject
    Public Property crackGraphicObject() As GraphicObjects.GraphicObject
        Get
            Return m_crackGraphicObject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_crackGraphicObject = value
        End Set
    End Property
    ''' <summary>
    ''' Free text with no uniqueness or emptiness check here. Two instances may carry the same name,
    ''' and an unset name reads as Nothing rather than an empty string.
    ''' </summary>
    Private m_name As String
    Public Property name() As String
        Get
            Return Me.m_name
        End Get
        Set(ByVal value As String)
            Me.m_name = value
        End Set
    End Property
    ''' <summary>
    ''' Position stored as a raw Double. Its unit is the separate Xunit code, and this class never
    ''' converts between units. For example, XPos = 12 with Xunit = 1 keeps both numbers exactly as
    ''' given.
    ''' </summary>
    Private m_XPos As Double
    Public Property XPos() As Double
        Get
            Return Me.m_XPos
        End Get
        Set(ByVal value As Double)
            Me.m_XPos = value
        End Set
    End Property
    ''' <summary>
    ''' Vertical counterpart of XPos. Its unit lives in Yunit, and nothing here clamps or validates
    ''' the value.
    ''' </summary>
    Private m_YPos As Double
    Public Property YPos() As Double
        Get
            Return Me.m_YPos
        End Get
        Set(ByVal value As Double)
            Me.m_YPos = value
        End Set
    End Property
    ''' <summary>
    ''' Length, width and height below are three independent Doubles with default 0. Their unit
    ''' codes are lenUnit, widUnit and hghUnit. Negative or zero sizes are accepted as given.
    ''' </summary>
    Private m_Len As Double
    Public Property Len() As Double
        Get
            Return Me.m_Len
        End Get
        Set(ByVal value As Double)
            Me.m_Len = value
        End Set
    End Property
    Private m_Wid As Double
    Public Property Wid() As Double
        Get
            Return Me.m_Wid
        End Get
        Set(ByVal value As Double)
            Me.m_Wid = value
        End Set
    End Property
    Private m_Hgh As Double
    Public Property Hgh() As Double
        Get
            Return Me.m_Hgh
        End Get
        Set(ByVal value As Double)
            Me.m_Hgh = value
        End Set
    End Property
    ''' <summary>
    ''' Integer unit codes default to 0. No range is checked, so any Int32 is stored, and it is up
    ''' to the reader to interpret the code.
    ''' </summary>
    Private m_Xunit As Integer
    Public Property Xunit() As Integer
        Get
            Return Me.m_Xunit
        End Get
        Set(ByVal value As Integer)
            Me.m_Xunit = value
        End Set
    End Property
    Private m_Yunit As Integer
    Public Property Yunit() As Integer
        Get
            Return Me.m_Yunit
        End Get
        Set(ByVal value As Integer)
            Me.m_Yunit = value
        End Set
    End Property
    Private m_lenUnit As Integer
    Public Property lenUnit() As Integer
        Get
            Return Me.m_lenUnit
        End Get
        Set(ByVal value As Integer)
            Me.m_lenUnit = value
        End Set
    End Property
    Private m_widUnit As Integer
    Public Property widUnit() As Integer
        Get
            Return Me.m_widUnit
        End Get
        Set(ByVal value As Integer)
            Me.m_widUnit = value
        End Set
    End Property
    ''' <summary>
    ''' General Boolean marker, False until set. This class assigns it no meaning and never reads
    ''' it.
    ''' </summary>
    Private m_flag As Boolean
    Public Property flag() As Boolean
        Get
            Return Me.m_flag
        End Get
        Set(ByVal value As Boolean)
            Me.m_flag = value
        End Set
    End Property
    ''' <summary>
    ''' Unit code for Hgh. It is declared apart from lenUnit and widUnit but follows the same rule:
    ''' stored as given, defaulting to 0.
    ''' </summary>
    Private m_hghUnit As Integer
    Public Property hghUnit() As Integer
        Get
            Return Me.m_hghUnit
        End Get
        Set(ByVal value As Integer)
            Me.m_hghUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Status held as a plain Integer code. Any value, including negatives, is stored without
    ''' checking against a fixed set.
    ''' </summary>
    Private m_CrackStatus As Integer
    Public Property CrackStatus() As Integer
        Get
            Return Me.m_CrackStatus
        End Get
        Set(ByVal value As Integer)
            Me.m_CrackStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean switch with default False. Its related shape is turobject, but setting one never
    ''' changes the other.
    ''' </summary>
    Private m_turningVane As Boolean
    Public Property turningVane() As Boolean
        Get
            Return Me.m_turningVane
        End Get
        Set(ByVal value As Boolean)
            Me.m_turningVane = value
        End Set
    End Property
    ''' <summary>
    ''' Direction held as a String, so it is Nothing until set and compared only by whatever code
    ''' reads it. It is kept apart from Frontflowdir and FlowType, and the three are not
    ''' synchronized.
    ''' </summary>
    Private m_FlowDirection As String
    Public Property FlowDirection() As String
        Get
            Return Me.m_FlowDirection
        End Get
        Set(ByVal value As String)
            Me.m_FlowDirection = value
        End Set
    End Property
    ''' <summary>
    ''' Flow amount with its unit in airFlowUnit. The pair must be set together by the caller, since
    ''' changing the unit does not rescale the number.
    ''' </summary>
    Private m_airFlow As Double
    Public Property airFlow() As Double
        Get
            Return Me.m_airFlow
        End Get
        Set(ByVal value As Double)
            Me.m_airFlow = value
        End Set
    End Property
    Private m_airFlowUnit As Integer
    Public Property airFlowUnit() As Integer
        Get
            Return Me.m_airFlowUnit
        End Get
        Set(ByVal value As Integer)
            Me.m_airFlowUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Integer code stored as given, default 0.
    ''' </summary>
    Private m_ccSpec As Integer
    Public Property ccSpec() As Integer
        Get
            Return Me.m_ccSpec
        End Get
        Set(ByVal value As Integer)
            Me.m_ccSpec = value
        End Set
    End Property
    ''' <summary>
    ''' Each thermal value from here down is a Double paired with its own Integer unit code.
    ''' Changing one half of a pair leaves the other half untouched.
    ''' </summary>
    Private m_heatRejec As Double
    Public Property heatRejec() As Double
        Get
            Return Me.m_heatRejec
        End Get
        Set(ByVal value As Double)
            Me.m_heatRejec = value
        End Set
    End Property
    Private m_heatRejecUnit As Integer
    Public Property heatRejecUnit() As Integer
        Get
            Return Me.m_heatRejecUnit
        End Get
        Set(ByVal value As Integer)
            Me.m_heatRejecUnit = value
        End Set
    End Property
    Private m_tempDrop As Double
    Public Property tempDrop() As Double
        Get
            Return Me.m_tempDrop
        End Get
        Set(ByVal value As Double)
            Me.m_tempDrop = value
        End Set
    End Property
    Private m_tempDropUnit As Integer
    Public Property tempDropUnit() As Integer
        Get
            Return Me.m_tempDropUnit
        End Get
        Set(ByVal value As Integer)
            Me.m_tempDropUnit = value
        End Set
    End Property
    Private m_supTemp As Double
    Public Property supTemp() As Double
        Get
            Return Me.m_supTemp
        End Get
        Set(ByVal value As Double)
            Me.m_supTemp = value
        End Set
    End Property
    Private m_supTempUnit As Integer
    Public Property supTempUnit() As Integer
        Get
            Return Me.m_supTempUnit
        End Get
        Set(ByVal value As Integer)
            Me.m_supTempUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Colour structure with its default value until assigned. Because it is a value type, the
    ''' getter returns a copy, so changing the returned value does not alter this object.
    ''' </summary>
    Private m_color As Color
    Public Property color() As Color
        Get
            Return Me.m_color
        End Get
        Set(ByVal value As Color)
            Me.m_color = value
        End Set
    End Property
    ''' <summary>
    ''' Visible and visiblility further down are two separate Booleans. Setting one does not affect
    ''' the other, and both default to False.
    ''' </summary>
    Private m_Visible As Boolean
    Public Property Visible() As Boolean
        Get
            Return Me.m_Visible
        End Get
        Set(ByVal value As Boolean)
            Me.m_Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean with default False, stored without any link to color.
    ''' </summary>
    Private m_Fill As Boolean
    Public Property Fill() As Boolean
        Get
            Return Me.m_Fill
        End Get
        Set(ByVal value As Boolean)
            Me.m_Fill = value
        End Set
    End Property
    ''' <summary>
    ''' The shape references from here onward are stored by reference. Replacing one drops this
    ''' object's hold on the old shape but does not remove or dispose it anywhere else.
    ''' </summary>
    Private m_statObject As GraphicObjects.GraphicObject
    Public Property statObject() As GraphicObjects.GraphicObject
        Get
            Return Me.m_statObject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_statObject = value
        End Set
    End Property
    Private m_dirObject As GraphicObjects.GraphicObject
    Public Property dirObject() As GraphicObjects.GraphicObject
        Get
            Return Me.m_dirObject
        End Get
        Set(ByVal Value As GraphicObjects.GraphicObject)
            Me.m_dirObject = Value
        End Set
    End Property
    Private m_turobject As GraphicObjects.GraphicObject
    Public Property turobject() As GraphicObjects.GraphicObject
        Get
            Return Me.m_turobject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_turobject = value
        End Set
    End Property
    ''' <summary>
    ''' Holds a Region instance by reference. This class never creates, copies or disposes it, so
    ''' its lifetime is managed by the code that assigns and replaces it.
    ''' </summary>
    Private m_reg As Region
    Public Property reg() As Region
        Get
            Return Me.m_reg
        End Get
        Set(ByVal value As Region)
            Me.m_reg = value
        End Set
    End Property
    ''' <summary>
    ''' Two further shape references kept side by side. They are independent slots: either may be
    ''' Nothing while the other is set.
    ''' </summary>
    Private m_ln1 As GraphicObjects.GraphicObject
    Public Property ln1() As GraphicObjects.GraphicObject
        Get
            Return Me.m_ln1
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_ln1 = value
        End Set
    End Property
    Private m_ln2 As GraphicObjects.GraphicObject
    Public Property ln2() As GraphicObjects.GraphicObject
        Get
            Return Me.m_ln2
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_ln2 = value
        End Set
    End Property
    ''' <summary>
    ''' Shape reference for text. Note that it is typed as a graphic object, not a String.
    ''' </summary>
    Private m_text As GraphicObjects.GraphicObject
    Public Property text() As GraphicObjects.GraphicObject
        Get
            Return Me.m_text
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_text = value
        End Set
    End Property
    ''' <summary>
    ''' Inlet and outlet objects are held by reference. Edits made through inl or out therefore
    ''' change the same instance any other holder sees.
    ''' </summary>
    Private m_inl As InletVO
    Public Property inl() As InletVO
        Get
            Return Me.m_inl
        End Get
        Set(ByVal value As InletVO)
            Me.m_inl = value
        End Set
    End Property
    Private m_out As OutletVO
    Public Property out() As OutletVO
        Get
            Return Me.m_out
        End Get
        Set(ByVal value As OutletVO)
            Me.m_out = value
        End Set
    End Property
    Private m_tempData As Double
    Public Property tempData() As String
        Get
            Return Me.m_tempData
        End Get
        Set(ByVal value As String)
            Me.m_tempData = value
        End Set
    End Property
    ''' <summary>
    ''' Plain Double with default 0 and no paired unit code.
    ''' </summary>
    Private m_rtTemp As Double
    Public Property rtTemp() As Double
        Get
            Return Me.m_rtTemp
        End Get
        Set(ByVal value As Double)
            Me.m_rtTemp = value
        End Set
    End Property
    Private m_spTemp As Double
    Public Property spTemp() As String
        Get
            Return Me.m_spTemp
        End Get
        Set(ByVal value As String)
            Me.m_spTemp = value
        End Set
    End Property
    Private m_mass_rate As Double
    Public Property mass_rate() As String
        Get
            Return Me.m_mass_rate
        End Get
        Set(ByVal value As String)
            Me.m_mass_rate = value
        End Set
    End Property
    ''' <summary>
    ''' Second direction string, separate from FlowDirection. Neither is derived from the other.
    ''' </summary>
    Private m_Frontflowdir As String
    Public Property Frontflowdir() As String
        Get
            Return Me.m_Frontflowdir
        End Get
        Set(ByVal value As String)
            Me.m_Frontflowdir = value
        End Set
    End Property
    ''' <summary>
    ''' Plain Double with default 0.
    ''' </summary>
    Private m_thermoStat As Double
    Public Property thermoStat() As Double
        Get
            Return Me.m_thermoStat
        End Get
        Set(ByVal value As Double)
            Me.m_thermoStat = value
        End Set
    End Property
    Private m_thermoStatUnit As Integer
    Public Property NewProperty() As Integer
        Get
            Return Me.m_thermoStatUnit
        End Get
        Set(ByVal value As Integer)
            Me.m_thermoStatUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Performance curve object held by reference. It is Nothing until assigned, so code that reads
    ''' its members must check first.
    ''' </summary>
    Private m_pCurve As PerformCurveVO
    Public Property pCurve() As PerformCurveVO
        Get
            Return Me.m_pCurve
        End Get
        Set(ByVal value As PerformCurveVO)
            Me.m_pCurve = value
        End Set
    End Property
    ''' <summary>
    ''' cracLib and cracLibType are two independent strings, each Nothing until set.
    ''' </summary>
    Private m_cracLib As String
    Public Property cracLib() As String
        Get
            Return Me.m_cracLib
        End Get
        Set(ByVal value As String)
            Me.m_cracLib = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean with default False. It is not linked to cracLib or the lib* flags.
    ''' </summary>
    Private m_udef As Boolean
    Public Property udef() As Boolean
        Get
            Return Me.m_udef
        End Get
        Set(ByVal value As Boolean)
            Me.m_udef = value
        End Set
    End Property
    Private m_cracLibType As String
    Public Property cracLibType() As String
        Get
            Return Me.m_cracLibType
        End Get
        Set(ByVal Value As String)
            Me.m_cracLibType = Value
        End Set
    End Property
    ''' <summary>
    ''' CoolTypeVO reference. Reading heattype.met while this is still Nothing raises a
    ''' NullReferenceException, so assign a CoolTypeVO before use.
    ''' </summary>
    Private m_heattype As CoolTypeVO
    Public Property heattype() As CoolTypeVO
        Get
            Return Me.m_heattype
        End Get
        Set(ByVal value As CoolTypeVO)
            Me.m_heattype = value
        End Set
    End Property
    ''' <summary>
    ''' The four lib* Booleans below are independent switches with default False. Setting one does
    ''' not change the others or any value they may relate to, such as tempDrop or supTemp.
    ''' </summary>
    Private m_libcool As Boolean
    Public Property libcool() As Boolean
        Get
            Return Me.m_libcool
        End Get
        Set(ByVal value As Boolean)
            Me.m_libcool = value
        End Set
    End Property
    Private m_libtempdrop As Boolean
    Public Property libtempdrop() As Boolean
        Get
            Return Me.m_libtempdrop
        End Get
        Set(ByVal value As Boolean)
            Me.m_libtempdrop = value
        End Set
    End Property
    Private m_libperform As Boolean
    Public Property libperform() As Boolean
        Get
            Return Me.m_libperform
        End Get
        Set(ByVal value As Boolean)
            Me.m_libperform = value
        End Set
    End Property
    Private m_libsuptemp As Boolean
    Public Property libsuptemp() As Boolean
        Get
            Return Me.m_libsuptemp
        End Get
        Set(ByVal value As Boolean)
            Me.m_libsuptemp = value
        End Set
    End Property
    ''' <summary>
    ''' Another shape slot, independent of the ones above.
    ''' </summary>
    Private m_recObject As GraphicObjects.GraphicObject
    Public Property recObject() As GraphicObjects.GraphicObject
        Get
            Return Me.m_recObject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_recObject = value
        End Set
    End Property
    ''' <summary>
    ''' Integer code stored as given, default 0.
    ''' </summary>
    Private m_loc As Integer
    Public Property loc() As Integer
        Get
            Return Me.m_loc
        End Get
        Set(ByVal value As Integer)
            Me.m_loc = value
        End Set
    End Property
    ''' <summary>
    ''' Shape reference kept separate from the text shape above. Both can be set at once.
    ''' </summary>
    Private m_makeText As GraphicObjects.GraphicObject
    Public Property makeText() As GraphicObjects.GraphicObject
        Get
            Return Me.m_makeText
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_makeText = value
        End Set
    End Property
    Private m_visiblility As Boolean
    Public Property visiblility() As Boolean
        Get
            Return Me.m_visiblility
        End Get
        Set(ByVal value As Boolean)
            Me.m_visiblility = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean with default False and no effect inside this class.
    ''' </summary>
    Private m_remove_ext As Boolean
    Public Property remove_ext() As Boolean
        Get
            Return Me.m_remove_ext
        End Get
        Set(ByVal value As Boolean)
            Me.m_remove_ext = value
        End Set
    End Property
    ''' <summary>
    ''' coilstatObject and coilstat are separate: assigning the shape does not set the Boolean, and
    ''' clearing the Boolean does not clear the shape.
    ''' </summary>
    Private m_coilstatObject As GraphicObjects.GraphicObject
    Public Property coilstatObject() As GraphicObjects.GraphicObject
        Get
            Return Me.m_coilstatObject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_coilstatObject = value
        End Set
    End Property
    Private m_coilstat As Boolean
    Public Property coilstat() As Boolean
        Get
            Return Me.m_coilstat
        End Get
        Set(ByVal value As Boolean)
            Me.m_coilstat = value
        End Set
    End Property
    ''' <summary>
    ''' Further independent shape slots, each Nothing until assigned.
    ''' </summary>
    Private m_cross_fan As GraphicObjects.GraphicObject
    Public Property cross_fan() As GraphicObjects.GraphicObject
        Get
            Return Me.m_cross_fan
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_cross_fan = value
        End Set
    End Property
    Private m_cross_coil As GraphicObjects.GraphicObject
    Public Property cross_coil() As GraphicObjects.GraphicObject
        Get
            Return Me.m_cross_coil
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_cross_coil = value
        End Set
    End Property
    Private m_arrow As GraphicObjects.GraphicObject
    Public Property arrow() As GraphicObjects.GraphicObject
        Get
            Return Me.m_arrow
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            Me.m_arrow = value
        End Set
    End Property
    ''' <summary>
    ''' x_cnt, y_cnt and z_cnt are independent Integer counts with default 0. Negative values are
    ''' not rejected.
    ''' </summary>
    Private m_x_cnt As Integer
    Public Property x_cnt() As Integer
        Get
            Return Me.m_x_cnt
        End Get
        Set(ByVal value As Integer)
            Me.m_x_cnt = value
        End Set
    End Property
    Private m_y_cnt As Integer
    Public Property y_cnt() As Integer
        Get
            Return Me.m_y_cnt
        End Get
        Set(ByVal value As Integer)
            Me.m_y_cnt = value
        End Set
    End Property
    Private m_z_cnt As Integer
    Public Property z_cnt() As Integer
        Get
            Return Me.m_z_cnt
        End Get
        Set(ByVal value As Integer)
            Me.m_z_cnt = value
        End Set
    End Property
    ''' <summary>
    ''' Integer code for flow, stored apart from the string direction fields and not derived from
    ''' them.
    ''' </summary>
    Private m_FlowType As Integer
    Public Property FlowType() As Integer
        Get
            Return Me.m_FlowType
        End Get
        Set(ByVal value As Integer)
            Me.m_FlowType = value
        End Set
    End Property
    ''' <summary>
    ''' Integer code stored as given, default 0.
    ''' </summary>
    Private m_allign As Integer
    Public Property allign() As Integer
        Get
            Return Me.m_allign
        End Get
        Set(ByVal value As Integer)
            Me.m_allign = value
        End Set
    End Property
End Class
