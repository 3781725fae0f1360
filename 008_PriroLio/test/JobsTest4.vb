''' <summary>
''' Jobs of the design window that sum up a layout: the assessment of its cooling, as the report
''' works it out from the units placed.
''' </summary>
<TestClass>
Public Class JobsTest4
    Inherits DesignWindowTest

    <TestMethod>
    Public Sub ACracRatedBySupplyTemperatureCoolsAtTheAirDensityOfItsSupplyInFahrenheit()
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Dim crac As Object = CType(Field(m, "crackObject"), Array).GetValue(0)
        Assert.AreEqual("3 3200 60 0", String.Join(" ", crac.ccSpec, crac.airFlow, crac.supTemp, crac.supTempUnit))
        m.GetType().GetMethod("assessthereport", Type.EmptyTypes).Invoke(m, Nothing)
        ' 3200 CFM × 60 × 0.24 × 39.758 / (60 °F + 20 + 460) × 20 / 12001.0591 = 5.654 tons, 19.89 kW.
        Assert.AreEqual(19.89, CDbl(Field(m, "cool_crac")), 0.001)
    End Sub
End Class
