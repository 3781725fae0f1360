''' <summary>
''' Holds project-wide settings as module fields: temperature and pressure ranges, unit codes and
''' auto flags, three direction values, a default temperature code, and a pathline setting.
''' </summary>
Module AdvPostProModule
    Public Temprature_Auto As Integer = 0
    Public Pressure_Auto As Integer = 0
    Public TempUnit, PressureUnit As Integer
    Public MinTemprature As Double = 0
    Public MaxTemprature As Double = 0
    Public MinPressure As Double = 0
    Public MaxPressure As Double = 0
    Public DefaultTemprature As Integer = 1
    Public XDirection As Integer = 0
    Public YDirection As Integer = 0
    Public ZDirection As Integer = 0
    Public Pathlines As String = "Medium"

End Module
