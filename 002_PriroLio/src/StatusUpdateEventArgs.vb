' Packages one status change as an immutable event argument: the constructor fixes an update kind,
' a graphic object, a message, a point and a number, and read-only properties return them
' unchanged.
Imports GO = PriroLio.GraphicObjects

Public Class StatusUpdateEventArgs
    Inherits EventArgs
    Private m_UpdateType As StatusUpdateType
    Private m_SelectedObject As GO.GraphicObject
    Private m_Message As String
    Private m_Coord As Point
    Private m_Amount As Single
    ''' <summary>
    ''' Stores all five values as given, with no checks, so Selection and StatusMessage may be
    ''' Nothing.
    ''' </summary>
    Public Sub New(UpdateType As StatusUpdateType, Selection As GO.GraphicObject, StatusMessage As String, Coord As Point, Amt As Single)
        m_UpdateType = UpdateType
        m_SelectedObject = Selection
        m_Message = StatusMessage
        m_Coord = Coord
        m_Amount = Amt
    End Sub
    Public ReadOnly Property Type As StatusUpdateType
        Get
            Return m_UpdateType
        End Get
    End Property
    Public ReadOnly Property SelectedObject As GO.GraphicObject
        Get
            Return m_SelectedObject
        End Get
    End Property
    Public ReadOnly Property Message As String
        Get
            Return m_Message
        End Get
    End Property
    Public ReadOnly Property Coordinates As Point
        Get
            Return m_Coord
        End Get
    End Property
    Public ReadOnly Property Amount As Single
        Get
            Return m_Amount
        End Get
    End Property
End Class
''' <summary>
''' Members take implicit values counting from zero in declaration order, so inserting one renumbers
''' those after it.
''' </summary>
Public Enum StatusUpdateType
    ObjectRotated
    ObjectMoved
    ObjectDeleted
    SurfaceZoomChanged
    FileLoaded
    FileSaved
    SelectionChanged
End Enum
