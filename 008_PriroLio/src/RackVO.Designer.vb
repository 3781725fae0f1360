Imports PriroLio.GraphicObjects
Public Class RackVO
    '*****************************************************************************
    '* Private (backing) members
    '*****************************************************************************

    Private m_make As Integer
    Private m_model As Integer
    Private m_name As String
    Private m_num As Integer
    Private m_length As Double
    Private m_width As Double
    Private m_height As Double
    Private m_xPos As Double
    Private m_zPos As Double
    Private m_rackAlign As Integer
    Private m_type As Integer
    Private m_lunit As Integer
    Private m_wunit As Integer
    Private m_hunit As Integer
    Private m_xunit As Integer
    Private m_zunit As Integer
    Private m_flowDir As Integer
    Private m_flowRate As ArrayList = New ArrayList
    Private m_flowRateUnit As ArrayList = New ArrayList
    Private m_thermalCond As Integer
    Private m_heatload As ArrayList = New ArrayList
    Private m_heatloadunit As ArrayList = New ArrayList
    Private m_tempRise As ArrayList = New ArrayList
    Private m_tempRiseunit As ArrayList = New ArrayList
    Private m_expectrise As ArrayList = New ArrayList
    Private m_expectriseunit As ArrayList = New ArrayList
    Private m_heatunit As Integer
    Private m_tempunit As Integer
    Private m_flowunit As Integer
    Private m_color As Color
    Private m_flag As Boolean
    Private m_rackGraphicobject As GraphicObject
    Private m_lineObject As ArrayList = New ArrayList
    Private m_textObject As GraphicObject
    Private m_dirObject As GraphicObject
    Private m_inds As Boolean                                               'To know whether rack is INDS rack or not
    Private m_cable As CableRackVO
    'Added for r47
    Private m_outlet_temp As ArrayList = New ArrayList                          'Copied from cabinet3d


    Private m_min_itemp As ArrayList = New ArrayList                            'Copied from cabinet3d

    Private m_ave_itemp As ArrayList = New ArrayList                            'Copied from cabinet3d


    Private m_max_itemp As ArrayList = New ArrayList                            'Copied from cabinet3d

    Private m_heat_flux As ArrayList = New ArrayList                            'Copied from cabinet3d


    '************************************
    Private m_visibility As Boolean
    Private m_x_cnt As Integer
    Private m_y_cnt As Integer
    Private m_z_cnt As Integer
    '*************
    'Added VED changes
    Private m_VED As Boolean
    Private m_VEDLength As Double
    Private m_VEDLengthunit As Integer
    '***************
    Private m_ductGraphicObject As ArrayList = New ArrayList
    'For VED placement
    Private m_hid As Integer
    Private m_hidU As Integer
    Private m_lid As Integer
    Private m_lidU As Integer
    Private m_wid As Integer
    Private m_widU As Integer
    'For cable containment
    Private m_cableGraphicObject As ArrayList = New ArrayList


    '*****************************************************************************
    '* Exposed properties (frontend)
    '*****************************************************************************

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

    Public Property name() As String
        Get
            Return m_name
        End Get
        Set(ByVal value As String)
            m_name = value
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

    Public Property length() As Double
        Get
            Return m_length
        End Get
        Set(ByVal value As Double)
            m_length = value
        End Set
    End Property

    Public Property width() As Double
        Get
            Return m_width
        End Get
        Set(ByVal value As Double)
            m_width = value
        End Set
    End Property

    Public Property height() As Double
        Get
            Return m_height
        End Get
        Set(ByVal value As Double)
            m_height = value
        End Set
    End Property

    Public Property xPos() As String
        Get
            Return m_xPos
        End Get
        Set(ByVal value As String)
            m_xPos = value
        End Set
    End Property

    Public Property zPos() As String
        Get
            Return m_zPos
        End Get
        Set(ByVal value As String)
            m_zPos = value
        End Set
    End Property

    Public Property rackAlign() As Integer
        Get
            Return m_rackAlign
        End Get
        Set(ByVal value As Integer)
            m_rackAlign = value
        End Set
    End Property

    Public Property type() As Integer
        Get
            Return m_type
        End Get
        Set(ByVal value As Integer)
            m_type = value
        End Set
    End Property

    Public Property lunit() As Integer
        Get
            Return m_lunit
        End Get
        Set(ByVal value As Integer)
            m_lunit = value
        End Set
    End Property

    Public Property wunit() As Integer
        Get
            Return m_wunit
        End Get
        Set(ByVal value As Integer)
            m_wunit = value
        End Set
    End Property

    Public Property hunit() As Integer
        Get
            Return m_hunit
        End Get
        Set(ByVal value As Integer)
            m_hunit = value
        End Set
    End Property

    Public Property xunit() As String
        Get
            Return m_xunit
        End Get
        Set(ByVal value As String)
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

    Public Property flowDir() As Integer
        Get
            Return m_flowDir
        End Get
        Set(ByVal value As Integer)
            m_flowDir = value
        End Set
    End Property

    Default Public Property flowRate(ByVal index As Integer) As Double
        Get
            Return m_flowRate(index)
        End Get
        Set(ByVal value As Double)
            m_flowRate.Add(value)
        End Set
    End Property

    Public Property flowRateUnit(ByVal index As Integer) As Integer
        Get
            Return m_flowRateUnit(index)
        End Get
        Set(ByVal value As Integer)
            m_flowRateUnit.Add(value)
        End Set
    End Property

    Public Property thermalCond() As Integer
        Get
            Return m_thermalCond
        End Get
        Set(ByVal value As Integer)
            m_thermalCond = value
        End Set
    End Property

    Public Property heatload(ByVal index As Integer) As Double
        Get
            Return m_heatload(index)
        End Get
        Set(ByVal value As Double)
            m_heatload.Add(value)
        End Set
    End Property

    Public Property heatloadunit(ByVal index As Integer) As Integer
        Get
            Return m_heatloadunit(index)
        End Get
        Set(ByVal value As Integer)
            m_heatloadunit.Add(value)
        End Set
    End Property


    Public Property tempRise(ByVal index As Integer) As Double
        Get
            Return m_tempRise(index)
        End Get
        Set(ByVal value As Double)
            m_tempRise.Add(value)
        End Set
    End Property

    Public Property tempRiseunit(ByVal index As Integer) As Integer
        Get
            Return m_tempRiseunit(index)
        End Get
        Set(ByVal value As Integer)
            m_tempRiseunit.Add(value)
        End Set
    End Property

    Public Property expectrise(ByVal index As Integer) As Double
        Get
            Return m_expectrise(index)
        End Get
        Set(ByVal value As Double)
            m_expectrise.Add(value)
        End Set
    End Property

    Public Property expectriseunit(ByVal index As Integer) As Integer
        Get
            Return m_expectriseunit(index)
        End Get
        Set(ByVal value As Integer)
            m_expectriseunit.Add(value)
        End Set
    End Property

    Public Property heatunit() As Integer
        Get
            Return m_heatunit
        End Get
        Set(ByVal value As Integer)
            m_heatunit = value
        End Set
    End Property

    Public Property tempunit() As Integer
        Get
            Return m_tempunit
        End Get
        Set(ByVal value As Integer)
            m_tempunit = value
        End Set
    End Property

    Public Property flowunit() As Integer
        Get
            Return m_flowunit
        End Get
        Set(ByVal value As Integer)
            m_flowunit = value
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

    Public Property rackGraphicobject() As GraphicObject
        Get
            Return m_rackGraphicobject
        End Get
        Set(ByVal value As GraphicObject)
            m_rackGraphicobject = value
        End Set
    End Property

    Public Property lineObject(ByVal index As Integer) As GraphicObject
        Get
            Return m_lineObject(index)
        End Get
        Set(ByVal value As GraphicObject)
            m_lineObject.Add(value)
        End Set
    End Property

    Public Property textObject() As GraphicObject
        Get
            Return m_textObject
        End Get
        Set(ByVal value As GraphicObject)
            m_textObject = value
        End Set
    End Property

    Public Property dirObject() As GraphicObject
        Get
            Return m_dirObject
        End Get
        Set(ByVal value As GraphicObject)
            m_dirObject = value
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

    Public Property cable() As CableRackVO
        Get
            Return m_cable
        End Get
        Set(ByVal value As CableRackVO)
            m_cable = value
        End Set
    End Property


    'Added for r47
    Public Property outlet_temp(ByVal index As Integer) As Double                           'Copied from cabinet3d
        Get
            Return m_outlet_temp(index)
        End Get
        Set(ByVal value As Double)
            m_outlet_temp.Add(value)
        End Set
    End Property
    Public Property min_itemp(ByVal index As Integer) As Double                           'Copied from cabinet3d
        Get
            Return m_min_itemp(index)
        End Get
        Set(ByVal value As Double)
            m_min_itemp.Add(value)
        End Set
    End Property

    Public Property ave_itemp(ByVal index As Integer) As Double                           'Copied from cabinet3d
        Get
            Return m_ave_itemp(index)
        End Get
        Set(ByVal value As Double)
            m_ave_itemp.Add(value)
        End Set
    End Property

    Public Property max_itemp(ByVal index As Integer) As Double                           'Copied from cabinet3d
        Get
            Return m_max_itemp(index)
        End Get
        Set(ByVal value As Double)
            m_max_itemp.Add(value)
        End Set
    End Property
    Public Property heat_flux(ByVal index As Integer) As Double                           'Copied from cabinet3d
        Get
            Return m_heat_flux(index)
        End Get
        Set(ByVal value As Double)
            m_heat_flux.Add(value)
        End Set
    End Property
    '********************************

    Public Property visibility() As Boolean
        Get
            Return m_visibility
        End Get
        Set(ByVal value As Boolean)
            m_visibility = value
        End Set
    End Property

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


    '********************For VED- Rack
    Public Property VED() As Boolean
        Get
            Return m_VED
        End Get
        Set(ByVal value As Boolean)
            m_VED = value
        End Set
    End Property

    Public Property VEDLength() As Double
        Get
            Return m_VEDLength
        End Get
        Set(ByVal value As Double)
            m_VEDLength = value
        End Set
    End Property
    Public Property VEDLengthunit() As Integer
        Get
            Return m_VEDLengthunit
        End Get
        Set(ByVal value As Integer)
            m_VEDLengthunit = value
        End Set
    End Property

    Public Property ductGraphicObject(ByVal index As Integer) As GraphicObject
        Get
            Return m_ductGraphicObject(index)
        End Get
        Set(value As GraphicObject)
            m_ductGraphicObject.Add(value)
        End Set
    End Property
    Public Property hid() As Integer
        Get
            Return m_hid
        End Get
        Set(ByVal value As Integer)
            m_hid = value
        End Set
    End Property

    Public Property hidU() As Integer
        Get
            Return m_hidU
        End Get
        Set(ByVal value As Integer)
            m_hidU = value
        End Set
    End Property
    Public Property lid() As Integer
        Get
            Return m_lid
        End Get
        Set(ByVal value As Integer)
            m_lid = value
        End Set
    End Property

    Public Property lidU() As Integer
        Get
            Return m_lidU
        End Get
        Set(ByVal value As Integer)
            m_lidU = value
        End Set
    End Property
    Public Property wid() As Integer
        Get
            Return m_wid
        End Get
        Set(ByVal value As Integer)
            m_wid = value
        End Set
    End Property

    Public Property widU() As Integer
        Get
            Return m_widU
        End Get
        Set(ByVal value As Integer)
            m_widU = value
        End Set
    End Property

    '*******************For Cable Containment
    Public Property cableGraphicObject(ByVal index As Integer) As GraphicObject
        Get
            Return m_cableGraphicObject(index)
        End Get
        Set(value As GraphicObject)
            m_cableGraphicObject.Add(value)
        End Set
    End Property
End Class
