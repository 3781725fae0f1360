''' <summary>
''' Shares two Double ratios project-wide; both read 0 until assigned.
''' </summary>
Module VertHorzRatioModule
    Public horz_ratio As Double
    Public vert_ratio As Double
End Module
