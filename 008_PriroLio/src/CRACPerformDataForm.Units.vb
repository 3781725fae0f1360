' Converts the CRAC performance values held by this form and by CracSpeciModule and CracDataModule
' between unit indexes, and reacts to the unit selectors. Temperatures make two hops:
' returntokelvinAbsolute or returntoKelvin takes a value from its current unit index to a common
' base, then returnTempusingUnitAbsolute or returnTempusingUnit takes it to the target index.
' Heats go through returntoWatt and then returnCCapUsingUnit. Each handler converts the first
' CracSpeciModule.num rows from the unit kept in a shared field (retu, tempu, dropu, heatu or
' tstatu) and only then overwrites that field, so the field keeps matching the stored numbers.
' CracSpeciModule.method decides whether data2 is converted as a heat, an absolute temperature or
' a temperature difference.
Partial Public Class CRACPerformDataForm
    Inherits System.Windows.Forms.Form


    Public Function returnTempusingUnit(ByVal temp As Double, ByVal id1 As Integer, ByVal id2 As Integer) As Double
        Return temp
    End Function

    Public Function returnTempusingUnitAbsolute(ByVal temp As Double, ByVal id1 As Integer, ByVal id2 As Integer) As Double
        Return temp

    End Function

    Private Sub stU1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub stU2_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub stU3_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub stU4_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub stU5_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub stU6_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub stU7_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub stU8_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub stU9_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub stU10_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Public Function returnHeatUsingUnit(ByVal heat As Double, ByVal id1 As Integer, ByVal id2 As Integer) As Double
        Return heat
    End Function

    Private Sub AirFlowUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AirFlowUnit.SelectedIndexChanged
        ' fu holds the index that was selected before this change, so the text is read as being in
        ' that unit and rescaled into the new one.
        Dim id As Integer
        id = AirFlowUnit.SelectedIndex
        Select Case id
            Case 0 '1000cfm
                If fu = 0 Then
                    AirflowInput.Text = Math.Round(CDbl(AirflowInput.Text) * 1, 2)
                End If
                If fu = 1 Then
                    ' Moving from index 1 to index 0 multiplies by 2118.88, so 1 becomes 2118.88.
                    ' Switching back multiplies by 0.000471947…, which turns 2118.88 into 1 after
                    ' rounding to 5 decimals. CDbl needs the text to parse as a number.
                    AirflowInput.Text = Math.Round(CDbl(AirflowInput.Text) * 2118.88, 2)
                End If
            Case 1 'cms
                If fu = 0 Then
                    AirflowInput.Text = Math.Round(CDbl(AirflowInput.Text) * 0.000471947443932643641267, 5)
                End If
                If fu = 1 Then
                    AirflowInput.Text = Math.Round(CDbl(AirflowInput.Text) * 1, 5)
                End If
        End Select
        ' Recorded after the conversion so the next change knows which unit the text is in. An
        ' index outside 0 and 1 leaves the text as it is, but it still becomes the new fu.
        fu = id
    End Sub
   
    Public Sub enableInputsforCRAC(ByVal state As Boolean)
        ' When frontflowvar is 1, every input keeps its current Enabled state whatever state is
        ' passed.
        If CracSpeciModule.frontflowvar = 1 Then
            Exit Sub
        End If
        DataNum.Enabled = state
        editthermotemp.Enabled = state
        airData1.Enabled = state
        airData2.Enabled = state
        airData3.Enabled = state
        airData4.Enabled = state
        airData5.Enabled = state
        airData6.Enabled = state
        airData7.Enabled = state
        airData8.Enabled = state
        airData9.Enabled = state
        airData10.Enabled = state
        airData11.Enabled = state
        airData12.Enabled = state
        airData13.Enabled = state
        airdata14.Enabled = state
        airdata15.Enabled = state
        airdata16.Enabled = state
        airdata17.Enabled = state
        airdata18.Enabled = state
        airdata19.Enabled = state
        airData20.Enabled = state
        airdata21.Enabled = state
        airdata22.Enabled = state
        airData23.Enabled = state
        airData24.Enabled = state
        airData25.Enabled = state
        heatData1.Enabled = state
        heatData2.Enabled = state
        heatData3.Enabled = state
        heatData4.Enabled = state
        heatData5.Enabled = state
        heatData6.Enabled = state
        heatData7.Enabled = state
        heatData8.Enabled = state
        heatData9.Enabled = state
        heatData10.Enabled = state
        heatData11.Enabled = state
        heatData12.Enabled = state
        heatData13.Enabled = state
        heatData14.Enabled = state
        heatData15.Enabled = state
        heatData16.Enabled = state
        heatData17.Enabled = state
        heatData18.Enabled = state
        heatData19.Enabled = state
        heatData20.Enabled = state
        heatData21.Enabled = state
        heatData22.Enabled = state
        heatData23.Enabled = state
        heatData24.Enabled = state
        heatData25.Enabled = state
    End Sub
    ''' <summary>
    ''' Scales a temperature difference with no offset, rounded to 3 decimals. For example, 18 at
    ''' index 0 and at index 3 both give 10. Indexes 1 and 2 pass through.
    ''' </summary>
    Public Function returntoKelvin(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0 'F
                temp = (5 / 9) * (temp)
            Case 1 'R
                temp = temp
            Case 2 'C
                temp = temp
            Case 3 'K
                temp = ((5 / 9)) * temp

        End Select
        temp = Math.Round(temp, 3)
        Return temp
    End Function
    ''' <summary>
    ''' Indexes 0 and 3 pass through, and indexes 1 and 2 multiply by 1.8. For example,
    ''' 10 at index 2 gives 18.
    ''' </summary>
    Public Function returntoDeltaF(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0
            Case 1
                temp = ((9 / 5)) * temp
            Case 2
                temp = ((9 / 5)) * temp
            Case 3
                temp = temp
        End Select
        ' Rounding to 3 decimals happens for every index, including the ones that pass through, so
        ' 10.00001 at index 2 gives 18.
        temp = Math.Round(temp, 3)
        Return temp
    End Function

    ''' <summary>
    ''' Absolute temperature to kelvin, rounded to 5 decimals. For example, 68 at index 0, 20 at
    ''' index 2 and 527.67 at index 3 all give 293.15. Index 1 passes through unchanged.
    ''' </summary>
    Public Function returntokelvinAbsolute(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0 'F
                ' The 32 offset is removed before scaling by 5/9, so 212 gives 100 before 273.15
                ' is added, which is 373.15.
                temp = ((5 / 9) * (temp - 32)) + 273.15
            Case 1 'R
                temp = temp
            Case 2 'C
                temp = temp + 273.15
            Case 3 'K
                temp = ((5 / 9)) * temp

        End Select
        temp = Math.Round(temp, 5)
        Return temp
    End Function
    ''' <summary>
    ''' Inverse of returntokelvinAbsolute: 293.15 gives 68 at index 0, 20 at index 2 and 527.67 at index 3. An
    ''' index outside 0 to 3 returns 0, not the input.
    ''' </summary>
    Public Function returnTempusingUnitAbsolute(ByVal temp As Double, ByVal id As Integer) As Double
        Dim out As Double
        Select Case id
            Case 0 'F
                ' Reverses the Fahrenheit branch of returntokelvinAbsolute: 300 gives 32 + 1.8 ×
                ' 26.85 = 80.33, and 80.33 maps back to 300.
                out = Math.Round(32 + (1.8 * (temp - 273.15)), 3)
            Case 1 'R
                out = Math.Round(temp, 3)
            Case 2 'C
                out = Math.Round(temp - 273.15, 3)
            Case 3 'K
                out = Math.Round(1.8 * temp, 3)

        End Select
        Return out
    End Function
    ''' <summary>
    ''' Difference counterpart of returntoKelvin: 10 gives 18 at index 0 and at index 3. An index
    ''' outside 0 to 3 returns 0.
    ''' </summary>
    Public Function returnTempusingUnit(ByVal temp As Double, ByVal id As Integer) As Double
        Dim out As Double
        Select Case id
            Case 0 'F
                out = Math.Round(1.8 * temp, 3)
            Case 1 'R
                out = Math.Round(temp, 3)
            Case 2 'C
                out = Math.Round(temp, 3)
            Case 3 'K
                out = Math.Round(1.8 * temp, 3)

        End Select
        Return out

    End Function
    ''' <summary>
    ''' Divides a watt value by the same factors that returntoWatt multiplies by, so 5000 at index 0
    ''' gives 5. An index outside 0 to 6 returns the input unchanged. With no As clause the result
    ''' is typed Object, which is why callers wrap it in Math.Round.
    ''' </summary>
    Public Function returnCCapUsingUnit(ByVal val As Double, ByVal id As Integer)
        Select Case id
            Case 0 'kW
                val = val / 1000
            Case 1 'W
                val = val * 1
            Case 2 'Btu/s
                val = val / 1.3558
            Case 3 'hp
                val = val / 745.6999
            Case 4 'Ton
                val = val / (0.2930833333333333333333333333333)
            Case 5 'kBtu/hr
                val = val / (0.0000001)
            Case 6 'tr
                val = val / (3517)
        End Select
        Return val
    End Function
    ''' <summary>
    ''' Multiplies into watts, so 2 at index 0 gives 2000 and 2 at index 3 gives 1491.3998. An index
    ''' outside 0 to 6 passes the value through unchanged.
    ''' </summary>
    Public Function returntoWatt(ByVal heat As Double, ByVal hu As Integer) As Double
        Select Case hu
            Case 0 'KW
                heat = heat * 1000
            Case 1 'W
                heat = heat * 1
            Case 2 'BTu/s
                heat = heat * 1.3558
            Case 3 'Hp
                heat = heat * 745.6999
            Case 4 'ton
                heat = heat * 0.2931
            Case 5 'kBTu/h
                heat = heat * 0.0000001
            Case 6 'TR 4°C
                heat = heat * 3517
        End Select
        Return heat
    End Function

    Private Sub retU_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles retU.SelectedIndexChanged
        Dim i As Integer
        For i = 0 To CracSpeciModule.num - 1
            ' Each row is read in the old unit CracSpeciModule.retu, so 20 with retu 2, switched
            ' to index 0, becomes 293.15 and then 68.
            data1(i) = returnTempusingUnitAbsolute(returntokelvinAbsolute(data1(i), CracSpeciModule.retu), retU.SelectedIndex)
            atu(i) = retU.SelectedIndex
        Next
        ' Must follow the loop: if retu were updated first, each row would be read in the new unit
        ' and left unchanged.
        CracSpeciModule.retu = retU.SelectedIndex
        ' Redraws the displayed values from the converted arrays.
        ShowVal()
    End Sub

   
    Public Sub SetPcurveforCracSpeci()
        ' The thermostat value moves to the global temperature unit first, and tstatu then records
        ' that unit so later conversions start from it.
        tstat = returnTempusingUnitAbsolute(returntokelvinAbsolute(tstat, tstatu), UnitModule.tmUnit)
        tstatu = UnitModule.tmUnit

        Dim i As Integer
        For i = 0 To CracSpeciModule.num - 1
            data1(i) = returnTempusingUnitAbsolute(returntokelvinAbsolute(data1(i), CracSpeciModule.retu), UnitModule.tmUnit)
            atu(i) = UnitModule.tmUnit

            ' Method 0 converts data2 as a heat and rounds it to 3 decimals. Method 1 converts it
            ' as an absolute temperature using tempu, and method 2 as a difference using dropu.
            If CracSpeciModule.method = 0 Then '2
                data2(i) = Math.Round(returnCCapUsingUnit(returntoWatt(data2(i), CracSpeciModule.heatu), UnitModule.cpUnit), 3)
            End If

            If CracSpeciModule.method = 1 Then '1
                data2(i) = returnTempusingUnitAbsolute(returntokelvinAbsolute(data2(i), CracSpeciModule.tempu), UnitModule.tmUnit)
            End If

            If CracSpeciModule.method = 2 Then '0
                data2(i) = returnTempusingUnit(returntoKelvin(data2(i), dropu), UnitModule.tmUnit)

            End If
            ' data3 is converted as an absolute temperature, data4 as a heat and data5 as a
            ' difference. Unlike data2, these are not rounded again here.
            CracSpeciModule.data3(i) = returnTempusingUnitAbsolute(returntokelvinAbsolute(CracSpeciModule.data3(i), CracSpeciModule.tempu), UnitModule.tmUnit)
            CracSpeciModule.data4(i) = returnCCapUsingUnit(returntoWatt(CracSpeciModule.data4(i), CracSpeciModule.heatu), UnitModule.cpUnit)
            CracSpeciModule.data5(i) = returnTempusingUnit(returntoKelvin(CracSpeciModule.data5(i), dropu), UnitModule.tmUnit)

            ' The CracDataModule arrays are converted with CracSpeciModule's unit fields, so both
            ' sets must be in the same units before this runs.
            CracDataModule.data3(i) = returnTempusingUnitAbsolute(returntokelvinAbsolute(CracDataModule.data3(i), CracSpeciModule.tempu), UnitModule.tmUnit)
            CracDataModule.data4(i) = returnCCapUsingUnit(returntoWatt(CracDataModule.data4(i), CracSpeciModule.heatu), UnitModule.cpUnit)
            CracDataModule.data5(i) = returnTempusingUnit(returntoKelvin(CracDataModule.data5(i), dropu), UnitModule.tmUnit)

            ' The per-row unit arrays are set to the global units so that they match the converted
            ' values.
            hru(i) = UnitModule.cpUnit
            stu(i) = UnitModule.tmUnit
            tdu(i) = UnitModule.tmUnit
        Next

        ' The shared unit fields change only after the loop, because every conversion inside it
        ' reads the old units.
        CracSpeciModule.retu = UnitModule.tmUnit
        CracSpeciModule.tempu = UnitModule.tmUnit
        dropu = UnitModule.tmUnit
        CracSpeciModule.heatu = UnitModule.cpUnit

    End Sub

    Private Sub tempU_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tempU.SelectedIndexChanged
        Select Case CracSpeciModule.method
            ' In method 0, data2 holds heats, so a temperature unit change leaves every value and
            ' tempu unchanged.
            Case 0 '2

            Case 1 '1
                Dim i As Integer
                For i = 0 To CracSpeciModule.num - 1
                    ' Absolute conversion: 20 with tempu 2, moved to index 0, becomes 68. data2
                    ' and data3 share the old unit tempu.
                    data2(i) = Math.Round((returnTempusingUnitAbsolute(returntokelvinAbsolute(data2(i), CracSpeciModule.tempu), tempU.SelectedIndex)), 3)
                    CracSpeciModule.data3(i) = Math.Round((returnTempusingUnitAbsolute(returntokelvinAbsolute(CracSpeciModule.data3(i), CracSpeciModule.tempu), tempU.SelectedIndex)), 3)
                    stu(i) = tempU.SelectedIndex
                Next
                CracSpeciModule.tempu = tempU.SelectedIndex
            Case 2 '0
                Dim i As Integer
                For i = 0 To CracSpeciModule.num - 1 ' tempertature Sub Cooling
                    ' Difference conversion from dropu: 10 with dropu 2, moved to index 0, gives
                    ' 10 and then 18. No 273.15 offset is applied.
                    data2(i) = Math.Round((returnTempusingUnit(returntoKelvin(data2(i), dropu), tempU.SelectedIndex)), 3)
                    CracSpeciModule.data5(i) = Math.Round((returnTempusingUnit(returntoKelvin(CracSpeciModule.data5(i), dropu), tempU.SelectedIndex)), 3)

                    tdu(i) = tempU.SelectedIndex

                Next

                ' Only dropu changes in this branch, and tempu keeps its value.
                dropu = tempU.SelectedIndex
        End Select

        Call showval()
    End Sub

    Private Sub editthermotempUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editthermotempUnit.SelectedIndexChanged

        ' Converts the stored tstat from tstatu into the selected unit, so 20 with tstatu 2, moved
        ' to index 0, shows 68.
        editthermotemp.Text = returnTempusingUnitAbsolute(returntokelvinAbsolute(tstat, tstatu), editthermotempUnit.SelectedIndex)
        ' Reading the text back makes tstat equal the rounded value on screen instead of the
        ' unrounded result.
        tstat = editthermotemp.Text
        tstatu = editthermotempUnit.SelectedIndex
    End Sub
    Private Sub heatU_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles heatU.SelectedIndexChanged
    
        Select Case CracSpeciModule.method
            ' Only method 0 keeps heats in data2, so only this branch converts. 5 with heatu 0,
            ' moved to index 1, gives 5000.
            Case 0 '2
                Dim i As Integer
                For i = 0 To CracSpeciModule.num - 1

                    data2(i) = Math.Round(returnCCapUsingUnit(returntoWatt(data2(i), CracSpeciModule.heatu), heatU.SelectedIndex), 3)
                    ' data4 is converted from the same old heatu as data2.
                    CracSpeciModule.data4(i) = Math.Round(returnCCapUsingUnit(returntoWatt(CracSpeciModule.data4(i), CracSpeciModule.heatu), heatU.SelectedIndex), 3)

                    hru(i) = heatU.SelectedIndex
                Next
                ' In methods 1 and 2, heatu is not updated, so it keeps the unit that was in force
                ' before this change.
                CracSpeciModule.heatu = heatU.SelectedIndex
            Case 1 '1

            Case 2 '0

        End Select

        Call showval()
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub DataNum_KeyDown(sender As Object, e As KeyEventArgs) Handles DataNum.KeyDown
        ' Enter applies the typed row count at once by re-running the DataNum_ValueChanged
        ' handler. KeyEventArgs is passed where EventArgs is expected.
        If e.KeyValue = Keys.Enter Then
            DataNum_ValueChanged(sender, e)
        End If
    End Sub

    Private Sub DataNum_Leave(sender As Object, e As EventArgs) Handles DataNum.Leave
        ' Leaving the control also applies the value, so a number typed without pressing Enter
        ' still takes effect.
        DataNum_ValueChanged(sender, e)

    End Sub


End Class
