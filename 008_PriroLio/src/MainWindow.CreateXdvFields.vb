' Declares the form controls for the "Create XDV" region of MainWindow and contains no logic of
' its own. Each field is Friend WithEvents, so event handlers elsewhere in MainWindow can bind to
' it with Handles clauses. The fields hold Nothing until control instances are assigned to them.
Imports PriroLio.CoolingTowerApproach
Imports System.Xml.XPath
Imports System.Windows.Forms
Imports System.Deployment.Application
Imports System.Security.Cryptography.X509Certificates
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports GraphicsSurface
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Welvoro.RSFLib
Imports Welvoro
Imports System.Math
Imports GO = GraphicObjects
Imports System.Drawing.Imaging
Imports CsUNI.Utils.IniFile
Imports Welvoro.CoolSim.CoolingTower2011
Imports PriroLio.Utils.ClassAnakainoses

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Create Resnet"


#Region " Create XDV "


    Friend WithEvents Label268 As Label
    ''' <summary>
    ''' editXDVLoc and createXDVLoc at 44 are two separate location combo boxes, so a handler bound
    ''' to one does not fire for the other.
    ''' </summary>
    Friend WithEvents editXDVLoc As ComboBox
    Friend WithEvents Label269 As Label
    Friend WithEvents Label270 As Label
    Friend WithEvents Label271 As Label
    Friend WithEvents Label241 As Label
    Friend WithEvents Label242 As Label
    ''' <summary>
    ''' createXDVSupPanel is declared as a TabControl, and the TabPage fields createSupGeometry and
    ''' createSupSpec are declared next to it.
    ''' </summary>
    Friend WithEvents createXDVSupPanel As TabControl
    Friend WithEvents createSupGeometry As TabPage
    Friend WithEvents Label250 As Label
    Friend WithEvents Label254 As Label
    Friend WithEvents Label272 As Label
    Friend WithEvents Panel43 As Panel
    Friend WithEvents createXDVLoc As ComboBox
    Friend WithEvents Label273 As Label
    Friend WithEvents Label274 As Label
    Friend WithEvents Label275 As Label
    Friend WithEvents Label276 As Label
    Friend WithEvents Panel44 As Panel
    ''' <summary>
    ''' The createDiff fields come in six TextBox/ComboBox pairs matched by name: StartX, StartY,
    ''' StartZ, Len, Wid and Hgh, each with a combo named with the suffix "unit".
    ''' </summary>
    Friend WithEvents createDiffStartYunit As ComboBox
    Friend WithEvents createDiffStartY As TextBox
    Friend WithEvents Label277 As Label
    Friend WithEvents createDiffWidunit As ComboBox
    Friend WithEvents createDiffWid As TextBox
    Friend WithEvents Label278 As Label
    ''' <summary>
    ''' createDiffLenunit is declared here, but its TextBox createDiffLen comes further down, so
    ''' match the pairs by name rather than by position.
    ''' </summary>
    Friend WithEvents createDiffLenunit As ComboBox
    Friend WithEvents createDiffHghunit As ComboBox
    Friend WithEvents createDiffHgh As TextBox
    Friend WithEvents Label279 As Label
    Friend WithEvents Label280 As Label
    Friend WithEvents createDiffStartZunit As ComboBox
    Friend WithEvents createDiffStartZ As TextBox
    Friend WithEvents createDiffStartXunit As ComboBox
    Friend WithEvents Label281 As Label
    Friend WithEvents Label282 As Label
    Friend WithEvents createDiffLen As TextBox
    Friend WithEvents createDiffStartX As TextBox
    Friend WithEvents Panel45 As Panel
    Friend WithEvents Label283 As Label
    Friend WithEvents Label284 As Label
    Friend WithEvents Label285 As Label
    Friend WithEvents createSupSpec As TabPage
    Friend WithEvents GroupBox33 As GroupBox
    Friend WithEvents Label286 As Label
    Friend WithEvents GroupBox34 As GroupBox
    Friend WithEvents Label287 As Label
    Friend WithEvents Panel47 As Panel
    Friend WithEvents Label288 As Label
    Friend WithEvents Panel48 As Panel
    Friend WithEvents Label289 As Label
    ''' <summary>
    ''' The numbered Label, Panel and GroupBox fields do not say what they are for in their names.
    ''' </summary>
    Friend WithEvents Panel49 As Panel

#End Region

#End Region


End Class
