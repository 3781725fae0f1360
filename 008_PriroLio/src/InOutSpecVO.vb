''' <summary>
''' Keeps inlet and outlet layout data. For each side it stores a count, a length and a width, each
''' with an integer unit code, plus per-entry X and Z offsets and their unit codes held in
''' ArrayLists. The scalar properties are plain field accessors. The eight indexed properties read
''' an entry by position but append on every assignment, so each list grows in the order values are
''' assigned. Nothing ties the list lengths to inlet_num or outlet_num, so reading index i requires
''' entries 0 through i to have been assigned first.
''' </summary>
Public Class InOutSpecVO

    ''' <summary>
    ''' Count kept apart from the offset lists. Setting it neither resizes nor checks them.
    ''' </summary>
    Private m_inlet_num As Int32

    Public Property inlet_num() As Int32
        Get
            Return Me.m_inlet_num
        End Get
        Set(ByVal value As Int32)
            Me.m_inlet_num = value
        End Set
    End Property
    Private m_inlet_len As Double

    Public Property inlet_len() As Double
        Get
            Return Me.m_inlet_len
        End Get
        Set(ByVal value As Double)
            Me.m_inlet_len = value
        End Set
    End Property
    Private m_inlet_wid As Double

    Public Property inlet_wid() As Double
        Get
            Return Me.m_inlet_wid
        End Get
        Set(ByVal value As Double)
            Me.m_inlet_wid = value
        End Set
    End Property
    ''' <summary>
    ''' Created empty with the object, so reads fail until at least one value has been appended.
    ''' </summary>
    Private m_inlet_offx As New ArrayList
    ''' <summary>
    ''' Default property: for an instance s, s(i) is the same as s.inlet_offx(i). It is the only
    ''' default member, so outlet lists must be named explicitly.
    ''' </summary>
    Default Public Property inlet_offx(ByVal index As Integer) As Double
        Get
            ' The ArrayList returns Object, which is converted back to Double here. An index at or
            ' past the list's Count throws ArgumentOutOfRangeException.
            Return Me.m_inlet_offx(index)
        End Get
        Set(ByVal value As Double)
            ' The index is ignored and the value is appended. On an empty list, s.inlet_offx(3) =
            ' 2.5 stores 2.5 at index 0, so s.inlet_offx(0) returns 2.5 and s.inlet_offx(3)
            ' throws.
            Me.m_inlet_offx.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Z offsets are kept in their own list. Its length may differ from the X list, since each list
    ''' grows only through its own setter.
    ''' </summary>
    Private m_inlet_offz As New ArrayList
    Public Property inlet_offz(ByVal index As Integer) As Double
        Get
            Return Me.m_inlet_offz(index)
        End Get
        Set(ByVal value As Double)
            Me.m_inlet_offz.Add(value)
        End Set
    End Property
    Private m_inlet_lenu As Int32

    Public Property inlet_lenu() As Int32
        Get
            Return Me.m_inlet_lenu
        End Get
        Set(ByVal value As Int32)
            Me.m_inlet_lenu = value
        End Set
    End Property
    Private m_inlet_widu As Int32

    Public Property inlet_widu() As Int32
        Get
            Return Me.m_inlet_widu
        End Get
        Set(ByVal value As Int32)
            Me.m_inlet_widu = value
        End Set
    End Property
    ''' <summary>
    ''' Unit codes for the X offsets are stored in a separate list. Entry k matches offset k only if
    ''' the caller appends both in the same order.
    ''' </summary>
    Private m_inlet_offxu As New ArrayList
    Public Property inlet_offxu(ByVal index As Integer) As Int32
        Get
            Return Me.m_inlet_offxu(index)
        End Get
        Set(ByVal value As Int32)
            ' Appends the boxed Int32 regardless of index, just like the offset setters.
            Me.m_inlet_offxu.Add(value)
        End Set
    End Property
    Private m_inlet_offzu As New ArrayList
    Public Property inlet_offzu(ByVal index As Integer) As Int32
        Get
            Return Me.m_inlet_offzu(index)
        End Get
        Set(ByVal value As Int32)
            Me.m_inlet_offzu.Add(value)
        End Set
    End Property
    ''' <summary>
    ''' Outlet members mirror the inlet ones field for field, with the same append-on-set rule for
    ''' the four indexed lists.
    ''' </summary>
    Private m_outlet_num As Int32

    Public Property outlet_num() As Int32
        Get
            Return Me.m_outlet_num
        End Get
        Set(ByVal value As Int32)
            Me.m_outlet_num = value
        End Set
    End Property
    Private m_outlet_len As Double

    Public Property outlet_len() As Double
        Get
            Return Me.m_outlet_len
        End Get
        Set(ByVal value As Double)
            Me.m_outlet_len = value
        End Set
    End Property
    Private m_outlet_wid As Double

    Public Property outlet_wid() As Double
        Get
            Return Me.m_outlet_wid
        End Get
        Set(ByVal value As Double)
            Me.m_outlet_wid = value
        End Set
    End Property
    ''' <summary>
    ''' Not a default property, so it is reached only as s.outlet_offx(i).
    ''' </summary>
    Private m_outlet_offx As New ArrayList
    Public Property outlet_offx(ByVal index As Integer) As Double
        Get
            Return Me.m_outlet_offx(index)
        End Get
        Set(ByVal value As Double)
            Me.m_outlet_offx.Add(value)
        End Set
    End Property
    Private m_outlet_offz As New ArrayList
    Public Property outlet_offz(ByVal index As Integer) As Double
        Get
            Return Me.m_outlet_offz(index)
        End Get
        Set(ByVal value As Double)
            Me.m_outlet_offz.Add(value)
        End Set
    End Property

    Private m_outlet_lenu As Int32

    Public Property outlet_lenu() As Int32
        Get
            Return Me.m_outlet_lenu
        End Get
        Set(ByVal value As Int32)
            Me.m_outlet_lenu = value
        End Set
    End Property
    Private m_outlet_widu As Int32

    Public Property outlet_widu() As Int32
        Get
            Return Me.m_outlet_widu
        End Get
        Set(ByVal value As Int32)
            Me.m_outlet_widu = value
        End Set
    End Property
    ''' <summary>
    ''' Outlet X unit codes. They are aligned with outlet_offx only by matching append order.
    ''' </summary>
    Private m_outlet_offxu As New ArrayList
    Public Property outlet_offxu(ByVal index As Integer) As Int32
        Get
            Return Me.m_outlet_offxu(index)
        End Get
        Set(ByVal value As Int32)
            Me.m_outlet_offxu.Add(value)
        End Set
    End Property
    Private m_outlet_offzu As New ArrayList
    Public Property outlet_offzu(ByVal index As Integer) As Int32
        Get
            Return Me.m_outlet_offzu(index)
        End Get
        Set(ByVal value As Int32)
            Me.m_outlet_offzu.Add(value)
        End Set
    End Property

End Class
