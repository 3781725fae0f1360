' Declares some of MainWindow's controls as WithEvents fields: tab pages, panels, check boxes and
' labels for editing how rooms, tiles and blocks are displayed, plus the main menu items and a
' tile-number combo box. Because they are WithEvents, any method in the class whose Handles clause
' names one of these fields is hooked to that control's events when the field is assigned. Each
' field stays Nothing until it is assigned.
Imports System.ComponentModel
Imports Welvoro.RSFLib.HelperFunctions
Imports Welvoro.CoolSim
Imports Welvoro.CoolSim.graphicStuff
Imports System.Security.Permissions
Imports Welvoro.CoolSim.pcModel
Imports Welvoro.CoolSim.graphicObjects
Imports Welvoro.CoolSim.graphicObjects.dignals

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form



#Region "Windows Form Designer generated code"
    ''' <summary>
    ''' Friend access makes these controls reachable from any code in the same assembly, not only
    ''' from this form.
    ''' </summary>
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents Label127 As System.Windows.Forms.Label
    Friend WithEvents editRoomDisplay As System.Windows.Forms.TabPage
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents Panel21 As System.Windows.Forms.Panel
    Friend WithEvents Label128 As System.Windows.Forms.Label
    Friend WithEvents editTileDisplay As System.Windows.Forms.TabPage
    Friend WithEvents Panel24 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Visibility and fill are separate check boxes, so each can be toggled without changing the
    ''' other.
    ''' </summary>
    Friend WithEvents editTileVisible As System.Windows.Forms.CheckBox
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents editTileFill As System.Windows.Forms.CheckBox
    Friend WithEvents Label130 As System.Windows.Forms.Label
    Friend WithEvents editBlockDisplay As System.Windows.Forms.TabPage
    Friend WithEvents Panel28 As System.Windows.Forms.Panel
    Friend WithEvents editBlockVisible As System.Windows.Forms.CheckBox
    Friend WithEvents Panel29 As System.Windows.Forms.Panel
    Friend WithEvents editBlockFill As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Block color is held in a Label, not an input control, so it has no editable value of its
    ''' own.
    ''' </summary>
    Friend WithEvents editBlockColor As System.Windows.Forms.Label
    Friend WithEvents Label132 As System.Windows.Forms.Label
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Reassigning any of these WithEvents menu fields moves its Handles-bound Click handlers from
    ''' the old item to the new one.
    ''' </summary>
    Friend WithEvents fileMenu As MenuItem
    Friend WithEvents newMenu As MenuItem
    Friend WithEvents importMenu As MenuItem
    Friend WithEvents debugMenu As MenuItem
    Friend WithEvents saveMenu As MenuItem
    Friend WithEvents exitMenu As MenuItem
    Friend WithEvents modemenu As MenuItem
    Friend WithEvents defaultMenu As MenuItem
    Friend WithEvents helpMenu As MenuItem
    Friend WithEvents Panel32 As System.Windows.Forms.Panel
    Friend WithEvents Label120 As System.Windows.Forms.Label
    Friend WithEvents createTileNumber As System.Windows.Forms.ComboBox
    Friend WithEvents Label134 As System.Windows.Forms.Label
    Friend WithEvents Label135 As System.Windows.Forms.Label
    Friend WithEvents Label136 As System.Windows.Forms.Label
    Friend WithEvents Label137 As System.Windows.Forms.Label
    Friend WithEvents Label138 As System.Windows.Forms.Label
    Friend WithEvents Label139 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
#End Region

End Class
