''' <summary>
''' MeshVO holds meshing parameters: Int32 switches and counts, and Double sizes and tolerances,
''' with no unit fields. Numbers default to zero and grid_auto to Nothing.
''' </summary>
Public Class MeshVO
    ''' <summary>
    ''' grid_auto is the only String property with a String backing field; code reading it gets
    ''' Nothing until it is set.
    ''' </summary>
    Private m_grid_auto As String
    Public Property grid_auto() As String
        Get
            Return Me.m_grid_auto
        End Get
        Set(ByVal value As String)
            Me.m_grid_auto = value
        End Set
    End Property
    ''' <summary>
    ''' Int32 fields given a fractional value under implicit conversion are rounded to the nearest
    ''' even integer. For example, 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private m_grid_perobject As Int32
    ''' <summary>
    ''' grid_perobject and the other Int32 switches accept any integer, not only 0 and 1, and
    ''' nothing limits them here.
    ''' </summary>
    Public Property grid_perobject() As Int32
        Get
            Return Me.m_grid_perobject
        End Get
        Set(ByVal value As Int32)
            Me.m_grid_perobject = value
        End Set
    End Property
    ''' <summary>
    ''' grid_usesize_x, grid_usesize_y and grid_usesize_z are kept apart, so each axis can be
    ''' switched on its own.
    ''' </summary>
    Private m_grid_usesize_x As Int32
    Public Property grid_usesize_x() As Int32
        Get
            Return Me.m_grid_usesize_x
        End Get
        Set(ByVal value As Int32)
            Me.m_grid_usesize_x = value
        End Set
    End Property
    Private m_grid_usesize_y As Int32
    Public Property grid_usesize_y() As Int32
        Get
            Return Me.m_grid_usesize_y
        End Get
        Set(ByVal value As Int32)
            Me.m_grid_usesize_y = value
        End Set
    End Property
    Private m_grid_usesize_z As Int32
    Public Property grid_usesize_z() As Int32
        Get
            Return Me.m_grid_usesize_z
        End Get
        Set(ByVal value As Int32)
            Me.m_grid_usesize_z = value
        End Set
    End Property
    ''' <summary>
    ''' grid_size_x is exposed as String over a Double, unlike grid_size_y and grid_size_z.
    ''' Assigning non-numeric text throws InvalidCastException, and both directions use the current
    ''' culture's number format.
    ''' </summary>
    Private m_grid_size_x As Double
    ''' <summary>
    ''' The implicit String and Double conversions in this property compile only with Option Strict
    ''' Off. The text given is not kept. Under a culture using a period as the decimal mark, setting
    ''' "1.50" stores 1.5, and reading it back gives "1.5", so a round trip can change the text. A
    ''' new instance reads back "0".
    ''' </summary>
    Public Property grid_size_x() As String
        Get
            Return Me.m_grid_size_x
        End Get
        Set(ByVal value As String)
            Me.m_grid_size_x = value
        End Set
    End Property
    Private m_grid_size_y As Double
    Public Property grid_size_y() As Double
        Get
            Return Me.m_grid_size_y
        End Get
        Set(ByVal value As Double)
            Me.m_grid_size_y = value
        End Set
    End Property
    Private m_grid_size_z As Double
    Public Property grid_size_z() As Double
        Get
            Return Me.m_grid_size_z
        End Get
        Set(ByVal value As Double)
            Me.m_grid_size_z = value
        End Set
    End Property
    ''' <summary>
    ''' job_ttol, like the other Double fields, takes any value, including zero, a negative value or
    ''' NaN, without a check.
    ''' </summary>
    Private m_job_ttol As Double
    Public Property job_ttol() As Double
        Get
            Return Me.m_job_ttol
        End Get
        Set(ByVal value As Double)
            Me.m_job_ttol = value
        End Set
    End Property
    ''' <summary>
    ''' no_group_ogrids and no_ogrids are separate Int32 fields, and nothing here ties one to the
    ''' other.
    ''' </summary>
    Private m_no_group_ogrids As Int32
    Public Property no_group_ogrids() As Int32
        Get
            Return Me.m_no_group_ogrids
        End Get
        Set(ByVal value As Int32)
            Me.m_no_group_ogrids = value
        End Set
    End Property
    ''' <summary>
    ''' plate_join_tolerance is an Int32, so a fractional tolerance cannot be held here. The
    ''' rounding rule above applies on assignment.
    ''' </summary>
    Private m_plate_join_tolerance As Int32
    ''' <summary>
    ''' Under implicit conversion, a Double beyond the Int32 range raises OverflowException here and
    ''' in the other Int32 properties, so a large tolerance fails rather than being clipped. A small
    ''' one is lost: for example, 0.4 is stored as 0.
    ''' </summary>
    Public Property plate_join_tolerance() As Int32
        Get
            Return Me.m_plate_join_tolerance
        End Get
        Set(ByVal value As Int32)
            Me.m_plate_join_tolerance = value
        End Set
    End Property
    Private m_o_groupht As Double
    Public Property o_groupht() As Double
        Get
            Return Me.m_o_groupht
        End Get
        Set(ByVal value As Double)
            Me.m_o_groupht = value
        End Set
    End Property
    ''' <summary>
    ''' cartesian is an Int32, not a Boolean, so reading it as a flag means comparing it with an
    ''' integer.
    ''' </summary>
    Private m_cartesian As Int32
    Public Property cartesian() As Int32
        Get
            Return Me.m_cartesian
        End Get
        Set(ByVal value As Int32)
            Me.m_cartesian = value
        End Set
    End Property
    ''' <summary>
    ''' min_cylinder_face and min_triangle_face are counts held as Int32; zero and negative values
    ''' are stored as given.
    ''' </summary>
    Private m_min_cylinder_face As Int32
    Public Property min_cylinder_face() As Int32
        Get
            Return Me.m_min_cylinder_face
        End Get
        Set(ByVal value As Int32)
            Me.m_min_cylinder_face = value
        End Set
    End Property
    ''' <summary>
    ''' max_ratio is a Double with no lower bound checked, so a ratio below 1 is accepted.
    ''' </summary>
    Private m_max_ratio As Double
    Public Property max_ratio() As Double
        Get
            Return Me.m_max_ratio
        End Get
        Set(ByVal value As Double)
            Me.m_max_ratio = value
        End Set
    End Property
    Private m_no_ogrids As Int32
    Public Property no_ogrids() As Int32
        Get
            Return Me.m_no_ogrids
        End Get
        Set(ByVal value As Int32)
            Me.m_no_ogrids = value
        End Set
    End Property
    ''' <summary>
    ''' height_max is also Int32. o_groupht and max_ogrid keep fractions because they are Double.
    ''' </summary>
    Private m_height_max As Int32
    Public Property height_max() As Int32
        Get
            Return Me.m_height_max
        End Get
        Set(ByVal value As Int32)
            Me.m_height_max = value
        End Set
    End Property
    ''' <summary>
    ''' min_elements_gap and min_elements_block are each Int32 and are not checked against each
    ''' other.
    ''' </summary>
    Private m_min_elements_gap As Int32
    Public Property min_elements_gap() As Int32
        Get
            Return Me.m_min_elements_gap
        End Get
        Set(ByVal value As Int32)
            Me.m_min_elements_gap = value
        End Set
    End Property
    Private m_min_triangle_face As Int32
    Public Property min_triangle_face() As Int32
        Get
            Return Me.m_min_triangle_face
        End Get
        Set(ByVal value As Int32)
            Me.m_min_triangle_face = value
        End Set
    End Property
    ''' <summary>
    ''' ignore_globals and ignore_perobject are independent Int32 fields, so both can be non-zero at
    ''' once; nothing here settles which one wins.
    ''' </summary>
    Private m_ignore_globals As Int32
    Public Property ignore_globals() As Int32
        Get
            Return Me.m_ignore_globals
        End Get
        Set(ByVal value As Int32)
            Me.m_ignore_globals = value
        End Set
    End Property
    Private m_ignore_perobject As Int32
    Public Property ignore_perobject() As Int32
        Get
            Return Me.m_ignore_perobject
        End Get
        Set(ByVal value As Int32)
            Me.m_ignore_perobject = value
        End Set
    End Property
    ''' <summary>
    ''' max_ogrid is a Double, while no_ogrids and no_group_ogrids are Int32, so arithmetic mixing
    ''' them is done in Double.
    ''' </summary>
    Private m_max_ogrid As Double
    Public Property max_ogrid() As Double
        Get
            Return Me.m_max_ogrid
        End Get
        Set(ByVal value As Double)
            Me.m_max_ogrid = value
        End Set
    End Property
    Private m_min_elements_block As Int32
    Public Property min_elements_block() As Int32
        Get
            Return Me.m_min_elements_block
        End Get
        Set(ByVal value As Int32)
            Me.m_min_elements_block = value
        End Set
    End Property
End Class
