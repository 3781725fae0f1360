''' <summary>
''' The saved form of a unit's performance curve.
''' </summary>
Public Class PerformCurveVO
End Class
