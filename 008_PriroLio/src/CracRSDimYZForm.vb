' Part of a Windows Forms class holding Double state, including maximum inlet and outlet lengths
' and widths, visible to the class's other partial parts.
Imports System.Math
Imports Welvoro.RSFLib.clsGlobalTools


Partial Public Class CracRSDimYZForm
    Inherits System.Windows.Forms.Form

    Private oil As Double
    Private oiw As Double
    Private ool As Double
    Private oow As Double
    ''' <summary>
    ''' One As clause types all four names as Double, and each starts at zero until assigned.
    ''' </summary>
    Private max_inlet_len, max_inlet_wid, max_outlet_len, max_outlet_wid As Double

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

End Class
