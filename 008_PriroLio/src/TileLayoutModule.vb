''' <summary>
''' Shares an Integer index, two Double offsets with Integer companions and three Boolean flags
''' project-wide; the flags start False and the numbers start at 0.
''' </summary>
Module TileLayoutModule
    Public tilelayoutindex As Integer
    Public tilelayout_xoffsetdist As Double
    Public tilelayout_zoffsetdist As Double
    Public tilelayout_zoffsetunit As Integer
    Public tilelayout_xoffsetunit As Integer
    Public feetchecbox As Boolean
    Public mmchecbox As Boolean
    Public snapcheck As Boolean
End Module
