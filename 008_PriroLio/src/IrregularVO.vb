''' <summary>
''' Describes an irregular shape as a list of PntsVO vertices plus a height with its Integer unit
''' code.
''' </summary>
Public Class IrregularVO

#Region " Variables Declarations "

    Private TempArrSize As Integer = 100
    Private m_num As Integer
    Private m_vert As ArrayList = New ArrayList()
    Private m_height As Double
    Private m_hunit As Integer

#End Region

#Region " Public Property Procedures "

    ''' <summary>
    ''' Num is a separate field and is not updated when vertices are added, so callers must set it
    ''' to match the vertex count.
    ''' </summary>
    Public Property Num() As Integer
        Get
            Return m_num
        End Get
        Set(ByVal Value As Integer)
            m_num = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property: shape(i) reads the i-th vertex, while assigning shape(i) appends
    ''' regardless of i, so vertices must be added in order.
    ''' </summary>
    Default Public Property vert(ByVal index As Integer) As PntsVO
        Get
            Return CType(m_vert(index), PntsVO)
        End Get
        Set(ByVal Value As PntsVO)
            m_vert.Add(Value)
        End Set

    End Property
    Public Property Height() As Double
        Get
            Return m_height
        End Get
        Set(ByVal Value As Double)
            m_height = Value
        End Set
    End Property
    Public Property Hunit() As Integer
        Get
            Return m_hunit
        End Get
        Set(ByVal Value As Integer)
            m_hunit = Value
        End Set
    End Property

#End Region

End Class
