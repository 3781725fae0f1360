' Declares the value types MainWindow uses to describe a model: tiles, blocks built from cuboid,
' cylinder or polygon shapes, crack records with inlet and outlet layouts, points, cylinder inputs
' and mesh options. Most measurements have a matching Integer unit field, so a number means
' something only together with its unit code. Every type here is a Structure, so assignment copies
' it. Array and object fields in the copy still refer to the same targets. Option Strict Off
' allows implicit narrowing conversions and late binding in this class.
Option Strict Off
Imports PriroLio.GraphicObjects
Imports GeneralModule.GeneralClass
Imports FrameConstModule.FrameConst
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Math
Imports LicenseResources.LicenseClass

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Structures"
    ''' <summary>
    ''' Array fields such as perOpenArea, flowdata, RackName and SensorHeight are Nothing in a new
    ''' Tile and must be sized with ReDim before indexing. Tile is a value type, so changing a field
    ''' on a copy taken from an array element or a For Each variable leaves the stored element
    ''' unchanged.
    ''' </summary>
    Public Structure Tile
        Dim name As String
        Dim align As Integer
        Dim num As Integer
        Dim xdist As Double
        Dim zdist As Double
        Dim len As Double
        Dim wid As Double
        Dim xunit As Integer
        Dim zunit As Integer
        Dim color As System.Drawing.Color
        Dim flag As Boolean
        Dim tileGraphicobject As GraphicObject
        Dim perOpenArea() As Double
        Dim perOpenAreaUnit() As Integer
        Dim inds As Boolean
        Dim lineobject() As GraphicObject
        Dim lineobject2() As GraphicObject
        Dim flowdata() As Double
        Dim visibility As Boolean
        Dim tileMake() As String
        Dim tileModel() As String
        Dim x_cnt As Integer
        Dim y_cnt As Integer
        Dim z_cnt As Integer
        '''Added for adaptive tile height
        Dim AdaptiveTileFlag() As Integer
        Dim RackName() As String
        Dim SensorHeight() As Double
        Dim SensorHghUnit() As Integer
    End Structure


    ''' <summary>
    ''' Holds sizes with per-axis unit codes, line graphics, fan and freq values, and four result
    ''' arrays; the arrays stay Nothing until sized.
    ''' </summary>
    Public Structure XDOUnit
        Dim sx As Double
        Dim sy As Double
        Dim sz As Double
        Dim sxunit As Integer
        Dim syunit As Integer
        Dim szunit As Integer
        Dim lineobject() As GraphicObject
        Dim fan As Integer
        Dim freq As Integer
        Dim rtTemp() As Double
        Dim spTemp() As Double
        Dim mass_rate() As Double
        Dim flux() As Double
    End Structure

    ''' <summary>
    ''' Shares the size, unit and result-array fields of XDOUnit. It replaces fan, freq and the line
    ''' objects with loc, a stacked flag and its stackobject graphic.
    ''' </summary>
    Public Structure XDVUnit
        Dim sx As Double
        Dim sy As Double
        Dim sz As Double
        Dim loc As Integer
        Dim sxunit As Integer
        Dim syunit As Integer
        Dim szunit As Integer
        Dim stacked As Boolean
        Dim stackobject As GraphicObject
        Dim rtTemp() As Double
        Dim spTemp() As Double
        Dim mass_rate() As Double
        Dim flux() As Double
    End Structure
    ''' <summary>
    ''' Each block embeds a cuboid and a cylinder by value, next to a Polygonal. An assignment such
    ''' as b.cub.length = 2 therefore compiles only when b is a variable or array element, not a
    ''' property or function result.
    ''' </summary>
    Public Structure block
        Dim blockgraphicobject As GraphicObject
        Dim name As String
        Dim loc As Integer
        Dim new_loc As Integer
        Dim type As Integer
        Dim cub As cuboid
        Dim cyl As cylinder
        Dim poly As Polygonal
        Dim heat As Double
        Dim heatUnit As Integer
        Dim color As Color
        ''' <summary>
        ''' In VB.NET a list like "fill, visible As Boolean" gives every name the stated type, so
        ''' both are Boolean; the next line likewise declares four Doubles.
        ''' </summary>
        Dim fill, visible As Boolean
        Dim x, y, len, wid As Double
        Dim flag As Boolean
        Dim visibility As Boolean
        Dim x_cnt As Integer
        Dim y_cnt As Integer
        Dim z_cnt As Integer
        Dim flow As Double
        Dim flowUnit As Integer
        Dim in_temp As Double
        Dim out_temp As Double
        Dim bl_cfm As Double
        Dim textobject As GraphicObject
        Dim Prev_loc As Integer
    End Structure

    Public Structure coolType
        Dim met As Integer
    End Structure

    ''' <summary>
    ''' Groups geometry, airflow and thermal values, library choices and many GraphicObject handles
    ''' in one record. Most numeric settings have their own Integer unit field, such as airFlowUnit
    ''' or supTempUnit. All object and string fields start as Nothing.
    ''' </summary>
    Public Structure crack
        Dim crackGraphicObject As GraphicObject
        Dim name As String
        Dim XPos, YPos, Len, Wid, Hgh As Double
        Dim Xunit, Yunit, lenUnit, widUnit As Integer
        Dim flag As Boolean
        Dim hghUnit As Integer
        Dim CrackStatus As Integer
        Dim turningVane As Boolean
        Dim TurningVaneHgh As Double
        Dim TurninhVaneHghUnit As Integer
        Dim FlowDirection As String
        Dim airFlow As Double
        Dim airFlowUnit As Integer
        Dim ccSpec As Integer
        Dim heatRejec As Double
        Dim heatRejecUnit As Integer
        Dim tempDrop As Double
        Dim tempDropUnit As Integer
        Dim supTemp As Double
        Dim supTempUnit As Integer
        Dim color As Color
        Dim Visible, Fill As Boolean
        Dim statObject, dirObject, turobject As GraphicObject
        Dim reg As Region
        Dim ln1, ln2, text As GraphicObject
        ''' <summary>
        ''' inl and out are nested structures, so their offset arrays start as Nothing inside every
        ''' new crack and need ReDim before use.
        ''' </summary>
        Dim inl As inlet
        Dim out As outlet
        Dim tempData As Double
        Dim rtTemp As Double
        Dim spTemp As Double
        Dim mass_rate As Double
        Dim Frontflowdir As String
        Dim thermoStat As Double
        Dim thermoStatUnit As Integer
        Dim pCurve As PerformCurve
        Dim cracLib As String
        Dim udef As Boolean
        Dim cracLibType As String
        Dim heattype As coolType
        Dim libcool, libtempdrop, libperform, libsuptemp As Boolean
        Dim recObject As GraphicObject
        Dim loc As Integer
        Dim makeText As GraphicObject
        Dim visiblility As Boolean
        Dim remove_ext As Boolean
        Dim coilstatObject As GraphicObject
        Dim coilstat As Boolean
        Dim cross_fan As GraphicObject
        Dim cross_coil As GraphicObject
        Dim arrow As GraphicObject
        Dim x_cnt As Integer
        Dim y_cnt As Integer
        Dim z_cnt As Integer
        Dim FlowType As Integer
        Dim allign As Integer
        Dim Ductflag As Integer
        Dim DuctName As String
    End Structure

    ''' <summary>
    ''' Each of the six measures carries its own unit code, so length and Xdist may be in different
    ''' units and must be converted separately.
    ''' </summary>
    Public Structure cuboid
        Dim length As Double
        Dim width As Double
        Dim height As Double
        Dim Xdist As Double
        Dim Ydist As Double
        Dim Zdist As Double
        Dim lUnit As Integer
        Dim wUnit As Integer
        Dim hUnit As Integer
        Dim xUnit As Integer
        Dim yunit As Integer
        Dim zUnit As Integer
    End Structure

    ''' <summary>
    ''' Holds only the orientation pair that cylinder also carries as vert and plane.
    ''' </summary>
    Public Structure cylBlock
        Dim vert As Boolean
        Dim plane As Integer
    End Structure

    ''' <summary>
    ''' Places the cylinder by its centre point, radius and height, each with its own unit code,
    ''' plus the same vert and plane orientation fields as cylBlock.
    ''' </summary>
    Public Structure cylinder
        Dim height As Double
        Dim Xcent As Double
        Dim Ycent As Double
        Dim zcent As Double
        Dim Rad As Double
        Dim hUnit As Integer
        Dim xUnit As Integer
        Dim yUnit As Integer
        Dim zunit As Integer
        Dim rUnit As Integer
        Dim vert As Boolean
        Dim plane As Integer
    End Structure

    ''' <summary>
    ''' The offset arrays offz and offx come with unit arrays offzu and offxu. All four are Nothing
    ''' until sized, and outlet repeats this exact layout.
    ''' </summary>
    Public Structure inlet
        Dim num As Integer
        Dim len As Double
        Dim wid As Double
        Dim lunit As Integer
        Dim wunit As Integer
        Dim offz() As Double
        Dim offzu() As Integer
        Dim offx() As Double
        Dim offxu() As Integer
    End Structure

    ''' <summary>
    ''' Switch-like options such as cartesian, no_ogrids and ignore_globals are Integers, and
    ''' grid_auto is a String. In a new mesh every number is zero and grid_auto is Nothing.
    ''' </summary>
    Public Structure mesh
        Dim grid_auto As String
        Dim grid_perobject As Integer
        Dim grid_usesize_x As Integer
        Dim grid_usesize_y As Integer
        Dim grid_usesize_z As Integer
        Dim grid_size_x As Double
        Dim grid_size_y As Double
        Dim grid_size_z As Double
        Dim job_ttol As Double
        Dim no_group_ogrids As Integer
        Dim plate_join_tolerance As Integer
        Dim o_groupht As Double
        Dim cartesian As Integer
        Dim min_cylinder_face As Integer
        Dim max_ratio As Double
        Dim no_ogrids As Integer
        Dim height_max As Integer
        Dim min_elements_gap As Integer
        Dim min_triangle_face As Integer
        Dim ignore_globals As Integer
        Dim ignore_perobject As Integer
        Dim max_ogrid As Double
        Dim min_elements_block As Integer
    End Structure

    Public Structure outlet
        Dim num As Integer
        Dim len As Double
        Dim wid As Double
        Dim lunit As Integer
        Dim wunit As Integer
        Dim offz() As Double
        Dim offzu() As Integer
        Dim offx() As Double
        Dim offxu() As Integer
    End Structure

    ''' <summary>
    ''' A point whose three coordinates each carry a unit code; all six fields default to zero.
    ''' </summary>
    Public Structure pnts
        Dim x As Double
        Dim y As Double
        Dim z As Double
        Dim xunit As Integer
        Dim yunit As Integer
        Dim zunit As Integer
    End Structure

    ''' <summary>
    ''' Unlike the other structures, the unit fields here are Double. Under Option Strict Off,
    ''' assigning one to an Integer unit field converts implicitly, and a value such as 2.5 rounds
    ''' to the even number 2.
    ''' </summary>
    Public Structure xycylInput
        Dim cylxyplanexinput As Double
        Dim cylxyplaneyinput As Double
        Dim cylxyplanezinput As Double
        Dim cylxyplanerinput As Double
        Dim cylxyplanehinput As Double
        Dim cylxyplanexunit As Double
        Dim cylxyplaneyunit As Double
        Dim cylxyplanezunit As Double
        Dim cylxyplanerunit As Double
        Dim cylxyplanehunit As Double
    End Structure

    ''' <summary>
    ''' Same layout as xycylInput, applied to the yz plane.
    ''' </summary>
    Public Structure yzcylInput
        Dim cylyzplanexinput As Double
        Dim cylyzplaneyinput As Double
        Dim cylyzplanezinput As Double
        Dim cylyzplanerinput As Double
        Dim cylyzplanehinput As Double
        Dim cylyzplanexunit As Double
        Dim cylyzplaneyunit As Double
        Dim cylyzplanezunit As Double
        Dim cylyzplanerunit As Double
        Dim cylyzplanehunit As Double
    End Structure
#End Region 'Structures

#Region "Enumeration"
    ''' <summary>
    ''' Members take values in declaration order, so licTrue is 0 and licFalse is 1. Compare against
    ''' the members rather than converting to Boolean, because CBool(licTrue) is False.
    ''' </summary>
    Public Enum licBool 'True false access for LIC
        licTrue
        licFalse
    End Enum
#End Region

End Class
