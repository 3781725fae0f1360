' Holds plain data objects for a layout model: a sub duct with its diffusers, a supply cooling
' unit, a diffuser-unit block, tile leakage settings and a floor tile. The classes do no
' calculation or validation; every property either stores a single value or reads from a private
' ArrayList. Each measurement is kept as a Double with a separate Integer unit code beside it, and
' no conversion happens here. Indexed properties append on set and read by position on get, so
' callers must set list values in the order they will later read them back. SupCoolVO links to
' DiffUnitVO through its Diff property, and SubDuctVO links to DiffuserVO objects.
Imports System
Imports System.Data.OleDb
Imports System.data
Imports System.Data.SqlClient
Imports System.Math
Imports Welvoro.RSFLib
Imports PriroLio.GraphicObjects

''' <summary>
''' Describes one sub duct: its size, its start position, a direction string and the diffusers
''' placed on it. Each dimension and coordinate is stored next to its own Integer unit code, and
''' reading a value does not change it.
''' </summary>
Public Class SubDuctVO
    Private m_Name As String
    Private m_Length As Double
    ''' <summary>
    ''' Unit code for m_Length. Width, height, StartX and StartY each have their own unit field in
    ''' the same way, so two lengths can be compared only after their unit codes are taken into
    ''' account.
    ''' </summary>
    Private m_LenUnit As Integer
    Private m_Width As Double
    Private m_WidUnit As Integer
    Private m_Height As Double
    Private m_HghUnit As Integer
    Private m_StartX As Double
    Private m_StartXUnit As Integer
    Private m_StartY As Double
    Private m_StartYUnit As Integer
    ''' <summary>
    ''' A free-form string that is stored as given; nothing in this class checks its content.
    ''' </summary>
    Private m_Direction As String
    ''' <summary>
    ''' A count that is kept apart from m_ArrDiffOnSub; setting one never updates the other, so the
    ''' two can disagree unless callers keep them in step.
    ''' </summary>
    Private m_NoOfDiffusers As Integer
    ''' <summary>
    ''' Unlike the lists in the other classes, this list is not created at construction. It stays
    ''' Nothing until a list is assigned through ArrDiffOnSub.
    ''' </summary>
    Private m_ArrDiffOnSub As ArrayList
    ''' <summary>
    ''' A single diffuser reference that is held separately from the list in m_ArrDiffOnSub.
    ''' </summary>
    Private m_objDiffuser As DiffuserVO

    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores any Double, including zero, negative values or NaN, without range checks.
    ''' </summary>
    Public Property Length() As Double
        Get
            Return m_Length
        End Get
        Set(ByVal Value As Double)
            m_Length = Value
        End Set
    End Property

    Public Property LenUnit() As Integer
        Get
            Return m_LenUnit
        End Get
        Set(ByVal Value As Integer)
            m_LenUnit = Value
        End Set
    End Property

    Public Property Width() As Double
        Get
            Return m_Width
        End Get
        Set(ByVal Value As Double)
            m_Width = Value
        End Set
    End Property

    Public Property WidUnit() As Integer
        Get
            Return m_WidUnit
        End Get
        Set(ByVal Value As Integer)
            m_WidUnit = Value
        End Set
    End Property


    Public Property Height() As Double
        Get
            Return m_Height
        End Get
        Set(ByVal Value As Double)
            m_Height = Value
        End Set
    End Property

    Public Property HghUnit() As Integer
        Get
            Return m_HghUnit
        End Get
        Set(ByVal Value As Integer)
            m_HghUnit = Value
        End Set
    End Property

    Public Property StartX() As Double
        Get
            Return m_StartX
        End Get
        Set(ByVal Value As Double)
            m_StartX = Value
        End Set
    End Property

    Public Property StartXUnit() As Integer
        Get
            Return m_StartXUnit
        End Get
        Set(ByVal Value As Integer)
            m_StartXUnit = Value
        End Set
    End Property

    Public Property StartY() As Double
        Get
            Return m_StartY
        End Get
        Set(ByVal Value As Double)
            m_StartY = Value
        End Set
    End Property

    Public Property StartYUnit() As Integer
        Get
            Return m_StartYUnit
        End Get
        Set(ByVal Value As Integer)
            m_StartYUnit = Value
        End Set
    End Property

    Public Property Direction() As String
        Get
            Return m_Direction
        End Get
        Set(ByVal Value As String)
            m_Direction = Value
        End Set
    End Property

    Public Property NoOfDiffusers() As Integer
        Get
            Return m_NoOfDiffusers
        End Get
        Set(ByVal Value As Integer)
            m_NoOfDiffusers = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list reference itself, not a copy, so items added through the
    ''' returned list appear in this object. The setter replaces the whole list.
    ''' </summary>
    Public Property ArrDiffOnSub() As ArrayList
        Get
            Return m_ArrDiffOnSub
        End Get
        Set(ByVal Value As ArrayList)
            m_ArrDiffOnSub = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores whatever reference it is given, Nothing included.
    ''' </summary>
    Public Property objDiffuser() As DiffuserVO
        Get
            Return m_objDiffuser
        End Get
        Set(ByVal Value As DiffuserVO)
            m_objDiffuser = Value
        End Set
    End Property
End Class

''' <summary>
''' Describes one supply cooling unit: its identity numbers, its sub-objects, a thermostat setting,
''' and several lists of readings and drawn graphic objects. All of its lists are created empty at
''' construction, so reading index 0 before anything has been set throws ArgumentOutOfRangeException
''' instead of returning a default.
''' </summary>
Public Class SupCoolVO
    Private m_name As String
    Private m_align As Integer
    Private m_num As Integer
    Private m_make As Integer
    Private m_model As Integer
    ''' <summary>
    ''' Boolean entries stored in the order they were set. The list is created here, so it is never
    ''' Nothing, but it starts empty.
    ''' </summary>
    Private m_status As ArrayList = New ArrayList
    ''' <summary>
    ''' m_XDV, m_XDO, m_Diff and m_pcurve are not created here and stay Nothing until they are
    ''' assigned.
    ''' </summary>
    Private m_XDV As XDVUnitVO
    Private m_XDO As XDOUnitVO
    Private m_Diff As DiffUnitVO
    Private m_pcurve As PerformCurveVO
    Private m_color As Color
    Private m_flag As Boolean
    Private m_flag2 As Boolean
    Private m_flowdir As Integer
    Private m_coolSpec As Integer
    ''' <summary>
    ''' m_coolCap, m_tempDrop and m_supTemp each pair with the unit list of the same name. Position
    ''' i of a value list matches position i of its unit list only if callers append to both lists
    ''' in the same order.
    ''' </summary>
    Private m_coolCap As ArrayList = New ArrayList
    Private m_tempDrop As ArrayList = New ArrayList
    Private m_supTemp As ArrayList = New ArrayList
    Private m_coolCapUnit As ArrayList = New ArrayList
    Private m_tempDropUnit As ArrayList = New ArrayList
    Private m_supTempUnit As ArrayList = New ArrayList
    Private m_inds As Boolean
    ''' <summary>
    ''' A single drawn object for the unit as a whole. The per-item drawn objects are kept in the
    ''' lists below.
    ''' </summary>
    Private m_SupCoolGraphicobject As GraphicObjects.GraphicObject
    Private m_lineobject As ArrayList = New ArrayList
    ''' <summary>
    ''' Flow readings with their unit codes in m_flowRateUnit, paired by position in the same way as
    ''' the cooling lists.
    ''' </summary>
    Private m_flowRate As ArrayList = New ArrayList
    Private m_flowRateUnit As ArrayList = New ArrayList
    ''' <summary>
    ''' Backing field for the property named NewProperty. No property in this class is called
    ''' visibility.
    ''' </summary>
    Private m_visibility As Boolean
    Private m_arrowobject As GraphicObjects.GraphicObject
    Private m_lnobject As GraphicObjects.GraphicObject
    Private m_textobject As GraphicObjects.GraphicObject
    ''' <summary>
    ''' Thermostat value with its unit code in m_thermoStatUnit. These are single values, not lists.
    ''' </summary>
    Private m_thermoStat As Double
    Private m_thermoStatUnit As Integer
    ''' <summary>
    ''' The lists from m_statObject to m_fan3object each hold GraphicObject references in the order
    ''' they were added, one drawn element per appended entry.
    ''' </summary>
    Private m_statObject As ArrayList = New ArrayList
    Private m_cross_statobject As ArrayList = New ArrayList
    Private m_cross_coilobject As ArrayList = New ArrayList
    Private m_coilObject As ArrayList = New ArrayList
    Private m_fan1object As ArrayList = New ArrayList
    Private m_fan2object As ArrayList = New ArrayList
    Private m_fan3object As ArrayList = New ArrayList
    ''' <summary>
    ''' Integer lists for fans and frequencies, and Boolean lists for coil and fan status. Each
    ''' grows only through its indexed setter.
    ''' </summary>
    Private m_fan As ArrayList = New ArrayList
    Private m_freq As ArrayList = New ArrayList
    Private m_coilstatus As ArrayList = New ArrayList
    Private m_fanstatus As ArrayList = New ArrayList
    ''' <summary>
    ''' Plain counters that are set from outside. No list in this class is sized or checked against
    ''' them.
    ''' </summary>
    Private m_x_cnt As Integer
    Private m_y_cnt As Integer
    Private m_z_cnt As Integer

    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = value
        End Set
    End Property
    Public Property align() As Integer
        Get
            Return m_align
        End Get
        Set(ByVal value As Integer)
            m_align = value
        End Set
    End Property
    Public Property num() As Integer
        Get
            Return m_num
        End Get
        Set(ByVal value As Integer)
            m_num = value
        End Set
    End Property
    Public Property make() As Integer
        Get
            Return m_make
        End Get
        Set(ByVal value As Integer)
            m_make = value
        End Set
    End Property
    Public Property model() As Integer
        Get
            Return m_model
        End Get
        Set(ByVal value As Integer)
            m_model = value
        End Set
    End Property
    ''' <summary>
    ''' The setter ignores the index and appends. For example, on an empty list, status(5) = True
    ''' stores at position 0. After that, status(0) returns True and status(5) throws
    ''' ArgumentOutOfRangeException, because Count is 1.
    ''' </summary>
    Public Property status(ByVal index As Integer) As Boolean
        Get
            ' The stored Object is converted to Boolean when it is returned.
            Return m_status.Item(index)
        End Get
        Set(ByVal value As Boolean)
            ' Each set adds a new entry, so setting the same index twice gives two entries rather
            ' than overwriting the first.
            m_status.Add(value)
        End Set
    End Property
    Public Property XDV() As XDVUnitVO
        Get
            Return m_XDV
        End Get
        Set(ByVal value As XDVUnitVO)
            m_XDV = value
        End Set
    End Property
    Public Property XDO() As XDOUnitVO
        Get
            Return m_XDO
        End Get
        Set(ByVal value As XDOUnitVO)
            m_XDO = value
        End Set
    End Property
    Public Property Diff() As DiffUnitVO
        Get
            Return m_Diff
        End Get
        Set(ByVal value As DiffUnitVO)
            m_Diff = value
        End Set
    End Property
    Public Property pcurve() As PerformCurveVO
        Get
            Return m_pcurve
        End Get
        Set(ByVal value As PerformCurveVO)
            m_pcurve = value
        End Set
    End Property
    Public Property color() As Color
        Get
            Return m_color
        End Get
        Set(ByVal value As Color)
            m_color = value
        End Set
    End Property
    Public Property flag() As Boolean
        Get
            Return m_flag
        End Get
        Set(ByVal value As Boolean)
            m_flag = value
        End Set
    End Property
    Public Property flag2() As Boolean
        Get
            Return m_flag2
        End Get
        Set(ByVal value As Boolean)
            m_flag2 = value
        End Set
    End Property
    Public Property flowdir() As Integer
        Get
            Return m_flowdir
        End Get
        Set(ByVal value As Integer)
            m_flowdir = value
        End Set
    End Property
    Public Property coolSpec() As Integer
        Get
            Return m_coolSpec
        End Get
        Set(ByVal value As Integer)
            m_coolSpec = value
        End Set
    End Property

    ''' <summary>
    ''' The value is read by position. If coolCap(i) = 12.5 is set, coolCapUnit(i) = 2 must also be
    ''' set as the matching append so that coolCapUnit(0) describes coolCap(0).
    ''' </summary>
    Public Property coolCap(ByVal index As Integer) As Double
        Get
            Return m_coolCap.Item(index)
        End Get
        Set(ByVal value As Double)
            ' Appends, so the index passed by the caller has no effect on where the value lands.
            m_coolCap.Add(value)
        End Set
    End Property
    Public Property tempDrop(ByVal index As Integer) As Double
        Get
            Return m_tempDrop.Item(index)
        End Get
        Set(ByVal value As Double)
            m_tempDrop.Add(value)
        End Set
    End Property

    Public Property supTemp(ByVal index As Integer) As Double
        Get
            Return m_supTemp.Item(index)
        End Get
        Set(ByVal value As Double)
            m_supTemp.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Unit codes line up with m_coolCap only by append order. There is no lookup by key.
    ''' </summary>
    Public Property coolCapUnit(ByVal index As Integer) As Integer
        Get
            Return m_coolCapUnit.Item(index)
        End Get
        Set(ByVal value As Integer)
            m_coolCapUnit.Add(value)
        End Set
    End Property
    Public Property tempDropUnit(ByVal index As Integer) As Integer
        Get
            Return m_tempDropUnit.Item(index)
        End Get
        Set(ByVal value As Integer)
            m_tempDropUnit.Add(value)
        End Set
    End Property
    Public Property supTempUnit(ByVal index As Integer) As Integer
        Get
            Return m_supTempUnit.Item(index)
        End Get
        Set(ByVal value As Integer)
            m_supTempUnit.Add(value)
        End Set
    End Property
    Public Property inds() As Boolean
        Get
            Return m_inds
        End Get
        Set(ByVal value As Boolean)
            m_inds = value
        End Set
    End Property
    Public Property SupCoolGraphicobject() As GraphicObjects.GraphicObject
        Get
            Return m_SupCoolGraphicobject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_SupCoolGraphicobject = value
        End Set
    End Property
    ''' <summary>
    ''' Reads a drawn line by position. Setting appends another reference and leaves the earlier
    ''' ones in place.
    ''' </summary>
    Public Property lineobject(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_lineobject.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_lineobject.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' A flow reading read by position. Its unit sits at the same position in m_flowRateUnit only
    ''' if the two lists were appended together.
    ''' </summary>
    Public Property flowRate(ByVal index As Integer) As Double
        Get
            Return m_flowRate.Item(index)
        End Get
        Set(ByVal value As Double)
            m_flowRate.Add(value)
        End Set
    End Property

    Public Property flowRateUnit(ByVal index As Integer) As Integer
        Get
            Return m_flowRateUnit.Item(index)
        End Get
        Set(ByVal value As Integer)
            m_flowRateUnit.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes m_visibility. Callers reach the visibility flag only through this name.
    ''' </summary>
    Public Property NewProperty() As Boolean
        Get
            Return m_visibility
        End Get
        Set(ByVal value As Boolean)
            m_visibility = value
        End Set
    End Property
    Public Property arrowobject() As GraphicObjects.GraphicObject
        Get
            Return m_arrowobject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_arrowobject = value
        End Set
    End Property
    Public Property lnobject() As GraphicObjects.GraphicObject
        Get
            Return m_lnobject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_lnobject = value
        End Set
    End Property
    Public Property textobject() As GraphicObjects.GraphicObject
        Get
            Return m_textobject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_textobject = value
        End Set
    End Property

    Public Property thermoStat() As Double
        Get
            Return m_thermoStat
        End Get
        Set(ByVal value As Double)
            m_thermoStat = value
        End Set
    End Property
    Public Property thermoStatUnit() As Integer
        Get
            Return m_thermoStatUnit
        End Get
        Set(ByVal value As Integer)
            m_thermoStatUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Stored graphic references are returned as they are. Appending the same object twice stores
    ''' it twice.
    ''' </summary>
    Public Property statObject(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_statObject.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_statObject.Add(value)
        End Set
    End Property
    Public Property cross_statobject(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_cross_statobject.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_cross_statobject.Add(value)
        End Set
    End Property
    Public Property cross_coilobject(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_cross_coilobject.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_cross_coilobject.Add(value)
        End Set
    End Property
    Public Property coilObject(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_coilObject.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_coilObject.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' The fan1, fan2 and fan3 lists are independent, so their lengths can differ.
    ''' </summary>
    Public Property fan1object(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_fan1object.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_fan1object.Add(value)
        End Set
    End Property
    Public Property fan2object(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_fan2object.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_fan2object.Add(value)
        End Set
    End Property
    Public Property fan3object(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_fan3object.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_fan3object.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Stored Integer values are read back by position. Any index that is not below the number of
    ''' appended entries throws.
    ''' </summary>
    Public Property fan(ByVal index As Integer) As Integer
        Get
            Return m_fan.Item(index)
        End Get
        Set(ByVal value As Integer)
            m_fan.Add(value)
        End Set
    End Property
    Public Property freq(ByVal index As Integer) As Integer
        Get
            Return m_freq.Item(index)
        End Get
        Set(ByVal value As Integer)
            m_freq.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Coil status entries are kept apart from m_status and m_fanstatus. Each list is filled by its
    ''' own setter only.
    ''' </summary>
    Public Property coilstatus(ByVal index As Integer) As Boolean
        Get
            Return m_coilstatus.Item(index)
        End Get
        Set(ByVal value As Boolean)
            m_coilstatus.Add(value)
        End Set
    End Property
    Public Property fanstatus(ByVal index As Integer) As Boolean
        Get
            Return m_fanstatus.Item(index)
        End Get
        Set(ByVal value As Boolean)
            m_fanstatus.Add(value)
        End Set
    End Property

    ''' <summary>
    ''' Set directly and never derived from list sizes. Reading it does not check the lists.
    ''' </summary>
    Public Property x_cnt() As Integer
        Get
            Return m_x_cnt
        End Get
        Set(ByVal value As Integer)
            m_x_cnt = value
        End Set
    End Property
    Public Property y_cnt() As Integer
        Get
            Return m_y_cnt
        End Get
        Set(ByVal value As Integer)
            m_y_cnt = value
        End Set
    End Property
    Public Property z_cnt() As Integer
        Get
            Return m_z_cnt
        End Get
        Set(ByVal value As Integer)
            m_z_cnt = value
        End Set
    End Property
End Class

''' <summary>
''' Holds a box-shaped block given by a start point (sx, sy, sz) and a size (len, wid, hgh). Each of
''' these has its own Integer unit code, and the block also carries four lists of per-entry
''' readings.
''' </summary>
Public Class DiffUnitVO
    Private m_sx As Double
    Private m_sy As Double
    Private m_sz As Double
    Private m_len As Double
    Private m_wid As Double
    Private m_hgh As Double
    Private m_sxunit As Integer
    Private m_syunit As Integer
    Private m_szunit As Integer
    Private m_lenunit As Integer
    Private m_widunit As Integer
    Private m_hghunit As Integer
    ''' <summary>
    ''' The lists m_rtTemp, m_spTemp, m_mass_rate and m_flux start empty and grow by append. Entries
    ''' at the same position relate to one another only if callers append them together.
    ''' </summary>
    Private m_rtTemp As ArrayList = New ArrayList
    Private m_spTemp As ArrayList = New ArrayList
    Private m_mass_rate As ArrayList = New ArrayList
    Private m_flux As ArrayList = New ArrayList

    Public Property sx() As Double
        Get
            Return m_sx
        End Get
        Set(ByVal value As Double)
            m_sx = value
        End Set
    End Property
    Public Property sy() As Double
        Get
            Return m_sy
        End Get
        Set(ByVal value As Double)
            m_sy = value
        End Set
    End Property
    Public Property sz() As Double
        Get
            Return m_sz
        End Get
        Set(ByVal value As Double)
            m_sz = value
        End Set
    End Property
    Public Property len() As Double
        Get
            Return m_len
        End Get
        Set(ByVal value As Double)
            m_len = value
        End Set
    End Property
    Public Property wid() As Double
        Get
            Return m_wid
        End Get
        Set(ByVal value As Double)
            m_wid = value
        End Set
    End Property
    Public Property hgh() As Double
        Get
            Return m_hgh
        End Get
        Set(ByVal value As Double)
            m_hgh = value
        End Set
    End Property
    Public Property sxunit() As Integer
        Get
            Return m_sxunit
        End Get
        Set(ByVal value As Integer)
            m_sxunit = value
        End Set
    End Property
    Public Property syunit() As Integer
        Get
            Return m_syunit
        End Get
        Set(ByVal value As Integer)
            m_syunit = value
        End Set
    End Property
    Public Property szunit() As Integer
        Get
            Return m_szunit
        End Get
        Set(ByVal value As Integer)
            m_szunit = value
        End Set
    End Property
    Public Property lenunit() As Integer
        Get
            Return m_lenunit
        End Get
        Set(ByVal value As Integer)
            m_lenunit = value
        End Set
    End Property
    Public Property widunit() As Integer
        Get
            Return m_widunit
        End Get
        Set(ByVal value As Integer)
            m_widunit = value
        End Set
    End Property
    Public Property hghunit() As Integer
        Get
            Return m_hghunit
        End Get
        Set(ByVal value As Integer)
            m_hghunit = value
        End Set
    End Property
    ''' <summary>
    ''' The setter appends regardless of the index, so rtTemp(0) returns the first value ever set.
    ''' </summary>
    Public Property rtTemp(ByVal index As Integer) As Double
        Get
            Return m_rtTemp.Item(index)
        End Get
        Set(ByVal value As Double)
            m_rtTemp.Add(value)
        End Set
    End Property
    Public Property spTemp(ByVal index As Integer) As Double
        Get
            Return m_spTemp.Item(index)
        End Get
        Set(ByVal value As Double)
            m_spTemp.Add(value)
        End Set
    End Property
    Public Property mass_rate(ByVal index As Integer) As Double
        Get
            Return m_mass_rate.Item(index)
        End Get
        Set(ByVal value As Double)
            m_mass_rate.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Reading any index that is not below the number of appended flux values throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Property flux(ByVal index As Integer) As Double
        Get
            Return m_flux.Item(index)
        End Get
        Set(ByVal value As Double)
            m_flux.Add(value)
        End Set
    End Property

End Class

''' <summary>
''' Holds a mass-style flow rate, a volumetric flow rate with its unit code, and three Integer
''' flags. The class does not interpret the flags, so their meaning lies with the code that reads
''' them.
''' </summary>
Public Class TileLekageVO
    Private m_Flowrate As Double
    Private m_VolumetricFlowrate As Double
    Private m_VolumetricFlowrateUnit As Integer
    ''' <summary>
    ''' Stored as Integer rather than Boolean, so any Integer value is accepted.
    ''' </summary>
    Private m_VolumetricFlowrateFlag As Integer
    Private m_FlowrateFlag As Integer
    Private m_LeakageFlag As Integer

    Public Property Flowrate() As Double
        Get
            Return m_Flowrate
        End Get
        Set(ByVal value As Double)
            m_Flowrate = value
        End Set
    End Property
    Public Property VolumetricFlowrate() As Double
        Get
            Return m_VolumetricFlowrate
        End Get
        Set(ByVal value As Double)
            m_VolumetricFlowrate = value
        End Set
    End Property
    Public Property VolumetricFlowrateUnit() As Integer
        Get
            Return m_VolumetricFlowrateUnit
        End Get
        Set(ByVal value As Integer)
            m_VolumetricFlowrateUnit = value
        End Set
    End Property
    Public Property VolumetricFlowrateFlag() As Integer
        Get
            Return m_VolumetricFlowrateFlag
        End Get
        Set(ByVal value As Integer)
            m_VolumetricFlowrateFlag = value
        End Set
    End Property
    Public Property FlowrateFlag() As Integer
        Get
            Return m_FlowrateFlag
        End Get
        Set(ByVal value As Integer)
            m_FlowrateFlag = value
        End Set
    End Property
    Public Property LeakageFlag() As Integer
        Get
            Return m_LeakageFlag
        End Get
        Set(ByVal value As Integer)
            m_LeakageFlag = value
        End Set
    End Property
End Class

''' <summary>
''' Describes one floor tile: its identity, its position, its size, drawn objects, per-entry
''' open-area and flow values, and make and model strings. All of its lists start empty and grow
''' only by append.
''' </summary>
Public Class TileVO
    Private m_name As String
    Private m_align As Integer
    Private m_num As Integer
    ''' <summary>
    ''' xdist and zdist have unit codes in m_xunit and m_zunit. m_len and m_wid have no unit fields
    ''' in this class.
    ''' </summary>
    Private m_xdist As Double
    Private m_zdist As Double
    Private m_len As Double
    Private m_wid As Double
    Private m_xunit As Integer
    Private m_zunit As Integer
    Private m_color As Color
    Private m_flag As Boolean
    Private m_tileGraphicobject As GraphicObjects.GraphicObject
    ''' <summary>
    ''' Open-area values and their unit codes, paired by position only if both lists are appended in
    ''' step.
    ''' </summary>
    Private m_perOpenArea As ArrayList = New ArrayList
    Private m_perOpenAreaUnit As ArrayList = New ArrayList
    Private m_inds As Boolean
    Private m_lineObject As ArrayList = New ArrayList
    Private m_lineObject2 As ArrayList = New ArrayList
    ''' <summary>
    ''' Flow values with no matching unit list.
    ''' </summary>
    Private m_flowdata As ArrayList = New ArrayList
    Private m_visibility As Boolean
    ''' <summary>
    ''' Make and model are stored as String lists here, while SupCoolVO keeps make and model as
    ''' single Integers.
    ''' </summary>
    Private m_tileMake As ArrayList = New ArrayList
    Private m_tileModel As ArrayList = New ArrayList
    Private m_x_cnt As Integer
    Private m_y_cnt As Integer
    Private m_z_cnt As Integer

    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = value
        End Set
    End Property
    Public Property align() As Integer
        Get
            Return m_align
        End Get
        Set(ByVal value As Integer)
            m_align = value
        End Set
    End Property
    Public Property num() As Integer
        Get
            Return m_num
        End Get
        Set(ByVal value As Integer)
            m_num = value
        End Set
    End Property
    Public Property xdist() As Double
        Get
            Return m_xdist
        End Get
        Set(ByVal value As Double)
            m_xdist = value
        End Set
    End Property
    Public Property zdist() As Double
        Get
            Return m_zdist
        End Get
        Set(ByVal value As Double)
            m_zdist = value
        End Set
    End Property
    Public Property len() As Double
        Get
            Return m_len
        End Get
        Set(ByVal value As Double)
            m_len = value
        End Set
    End Property
    Public Property wid() As Double
        Get
            Return m_wid
        End Get
        Set(ByVal value As Double)
            m_wid = value
        End Set
    End Property
    Public Property xunit() As Integer
        Get
            Return m_xunit
        End Get
        Set(ByVal value As Integer)
            m_xunit = value
        End Set
    End Property
    Public Property zunit() As Integer
        Get
            Return m_zunit
        End Get
        Set(ByVal value As Integer)
            m_zunit = value
        End Set
    End Property
    Public Property color() As Color
        Get
            Return m_color
        End Get
        Set(ByVal value As Color)
            m_color = value
        End Set
    End Property
    Public Property flag() As Boolean
        Get
            Return m_flag
        End Get
        Set(ByVal value As Boolean)
            m_flag = value
        End Set
    End Property
    Public Property tileGraphicobject() As GraphicObjects.GraphicObject
        Get
            Return m_tileGraphicobject
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_tileGraphicobject = value
        End Set
    End Property
    ''' <summary>
    ''' The index is used only when reading. Each set appends at the end, so the values come back in
    ''' the order they were set.
    ''' </summary>
    Public Property perOpenArea(ByVal index As Integer) As Double
        Get
            Return m_perOpenArea.Item(index)
        End Get
        Set(ByVal value As Double)
            m_perOpenArea.Add(value)
        End Set
    End Property
    Public Property perOpenAreaUnit(ByVal index As Integer) As Integer
        Get
            Return m_perOpenAreaUnit.Item(index)
        End Get
        Set(ByVal value As Integer)
            m_perOpenAreaUnit.Add(value)
        End Set
    End Property
    Public Property inds() As Boolean
        Get
            Return m_inds
        End Get
        Set(ByVal value As Boolean)
            m_inds = value
        End Set
    End Property
    Public Property lineObject(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_lineObject.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_lineObject.Add(value)
        End Set
    End Property
    Public Property lineObject2(ByVal index As Integer) As GraphicObjects.GraphicObject
        Get
            Return m_lineObject2.Item(index)
        End Get
        Set(ByVal value As GraphicObjects.GraphicObject)
            m_lineObject2.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Appending a flow value never replaces one already stored. Repeated sets make the list
    ''' longer.
    ''' </summary>
    Public Property flowdata(ByVal index As Integer) As Double
        Get
            Return m_flowdata.Item(index)
        End Get
        Set(ByVal value As Double)
            m_flowdata.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes m_visibility, in the same way as the property of the same name in
    ''' SupCoolVO.
    ''' </summary>
    Public Property NewProperty() As Boolean
        Get
            Return m_visibility
        End Get
        Set(ByVal value As Boolean)
            m_visibility = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the String stored at that position. A position that has not been filled yet throws
    ''' rather than returning Nothing.
    ''' </summary>
    Public Property tileMake(ByVal index As Integer) As String
        Get
            Return m_tileMake.Item(index)
        End Get
        Set(ByVal value As String)
            m_tileMake.Add(value)
        End Set
    End Property
    Public Property tileModel(ByVal index As Integer) As String
        Get
            Return m_tileModel.Item(index)
        End Get
        Set(ByVal value As String)
            m_tileModel.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Independent counters that are not kept in step with any list in this class.
    ''' </summary>
    Public Property x_cnt() As Integer
        Get
            Return m_x_cnt
        End Get
        Set(ByVal value As Integer)
            m_x_cnt = value
        End Set
    End Property
    Public Property y_cnt() As Integer
        Get
            Return m_y_cnt
        End Get
        Set(ByVal value As Integer)
            m_y_cnt = value
        End Set
    End Property
    Public Property z_cnt() As Integer
        Get
            Return m_z_cnt
        End Get
        Set(ByVal value As Integer)
            m_z_cnt = value
        End Set
    End Property
End Class
