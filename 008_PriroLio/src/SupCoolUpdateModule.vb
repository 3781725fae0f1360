''' <summary>
''' Declares three Double arrays with the same names as arrays in SupCoolSpeciModule, plus an
''' Integer count.
''' </summary>
Module SupCoolUpdateModule
    Public supdata3() As Double
    Public supdata4() As Double
    Public supdata5() As Double
    Public supnum As Integer
End Module
