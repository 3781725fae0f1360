''' <summary>
''' Holds shared numeric settings, three Boolean switches and nine arrays project-wide. The arrays
''' start as Nothing, so code must size them, for example with ReDim, before indexing them. The
''' Booleans start False, and nothing here ties supdatanum to the array lengths.
''' </summary>
Module SupCoolSpeciModule
    Public supdatanum As Integer
    Public supflowRate As Double
    Public supflowRateUnit As Integer
    Public supmethod As Integer
    Public supdata1 As Double()
    Public supdata2 As Double()
    Public supdata3 As Double()
    Public supdata4 As Double()
    Public supdata5 As Double()
    Public supatu As Integer()
    Public supstu As Integer()
    Public suphru As Integer()
    Public suptdu As Integer()
    Public suptstat As Double
    Public suptstatu As Integer
    Public supretu As Integer
    Public suptempu As Integer
    Public supdropu As Integer
    Public supheatu As Integer
    Public supcool As Boolean
    Public suptempdrop As Boolean
    Public supsuptemp As Boolean
End Module
