''' <summary>
''' Holds a single Int32 value, met, behind a plain read/write property.
''' </summary>
Public Class CoolTypeVO
    Private m_met As Int32
    Public Property met() As Int32
        Get
            Return Me.m_met
        End Get
        Set(ByVal value As Int32)
            Me.m_met = value
        End Set
    End Property
End Class
