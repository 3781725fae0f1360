' Builds multi-line hover text for racks and cooling units on the two design surfaces and attaches
' it to them through the shared tooltip object tsk. Each method starts from the object picked by
' the Rack_id or Crac_id field, reads its stored inputs, and turns positions into grid column and
' row, flows into CFM and temperatures into Fahrenheit. A second block, headed by a dashed rule,
' adds solver results only when checkforResultsFile reports true. The two CRAC methods emit
' identical text and differ only in which surface receives it, so edits to one should be copied to
' the other.
Imports System.Math
Imports Welvoro.CoolSim
Imports System.Drawing.Drawing2D
Imports GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Shows the tooltip for one unit of the rack group at Rack_id, where id is the zero-based unit
    ''' within that group. The unit's position is the group origin plus id unit sizes: along x by
    ''' length when rackAlign is 0, otherwise along z by width. For example, xPos 10 ft, length 2 ft
    ''' and id 3 give x = 10 + 3 * 2 = 16 ft, which goes to findtheColumn and findtheRow.
    ''' </summary>
    Sub showToolTipForRack(ByVal id As Integer, ByVal id2 As Integer)
        ' Without a selection on DesignSurface2 the method returns early and the tooltip keeps
        ' whatever text it had before.
        If DesignSurface2.SelectedObject Is Nothing Then
            Exit Sub
        End If
        ' Any exception, such as an id beyond the length of a per-unit array, is swallowed, so
        ' SetToolTip is skipped and the old text stays.
        Try
            Dim drackinfo, vbCrLf As String

            ' This local shadows the built-in vbCrLf constant with the same carriage-return and
            ' line-feed pair, so every line ends the same way.
            vbCrLf = Chr(13) & Chr(10)
            drackinfo = ""
            drackinfo += "Name: " + rackObject(Rack_id).name + vbCrLf
            ' The number shown is one-based, so id 0 is displayed as Rack No. 1.
            drackinfo += "Rack No.: " + (id + 1).ToString() + vbCrLf
            If rackObject(Rack_id).rackAlign = 0 Then
                ' Both coordinates are passed through returntofeetindex with their own unit fields
                ' before the offset is added, so the length is scaled the same way as xPos.
                drackinfo += "Col: " + findtheColumn((returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) + id * returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)), returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit)) + ", "
                drackinfo += "Row: " + findtheRow((returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) + id * returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)), returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit)) + vbCrLf
            Else
                ' Same lookup as the rackAlign 0 branch, but x stays fixed and the per-unit offset
                ' is added to z using width and wunit.
                drackinfo += "Col: " + findtheColumn(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), (returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) + id * returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit))) + ", "
                drackinfo += "Row: " + findtheRow(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), (returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) + id * returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit))) + vbCrLf
            End If
            ' When thermalCond is 0 the rack is specified by heat load; any other value means it
            ' is specified by temperature rise, and the heat load only appears later from results.
            If (rackObject(Rack_id).thermalCond = 0) Then 'Heat Load so we can use it directly
                ' With RackBuilderFlag 0, heatload is shown exactly as stored, rounded to 2
                ' places, with the label taken from heatloadunit. A unit code outside 0 to 5
                ' matches no Case and adds no heat line.
                If (rackObject(Rack_id).RackBuilderFlag = 0) Then
                    ' When inds is true each unit has its own entry at id; otherwise entry 0 is
                    ' shared by the whole group, so every unit shows the same value.
                    If (rackObject(Rack_id).inds) Then
                        Select Case rackObject(Rack_id).heatloadunit(id) '0 is for KW,1 for W,2 for lb-ft/sec,3 for hp,4 for Btu/h,5 for erg/s"
                            Case 0
                                drackinfo += "Heat Load(kW): " + Round(rackObject(Rack_id).heatload(id), 2).ToString() + vbCrLf
                            Case 1
                                drackinfo += "Heat Load(W): " + Round(rackObject(Rack_id).heatload(id), 2).ToString() + vbCrLf
                            Case 2
                                drackinfo += "Heat Load(lb-ft/sec): " + Round(rackObject(Rack_id).heatload(id), 2).ToString() + vbCrLf
                            Case 3
                                drackinfo += "Heat Load(hp): " + Round(rackObject(Rack_id).heatload(id), 2).ToString() + vbCrLf
                            Case 4
                                drackinfo += "Heat Load(Btu/h): " + Round(rackObject(Rack_id).heatload(id), 2).ToString() + vbCrLf
                            Case 5
                                drackinfo += "Heat Load(erg/s): " + Round(rackObject(Rack_id).heatload(id), 2).ToString() + vbCrLf
                        End Select
                    Else
                        Select Case rackObject(Rack_id).heatloadunit(0) '0 is for KW,1 for W,2 for lb-ft/sec,3 for hp,4 for Btu/h,5 for erg/s"
                            Case 0
                                drackinfo += "Heat Load(kW): " + Round(rackObject(Rack_id).heatload(0), 2).ToString() + vbCrLf
                            Case 1
                                drackinfo += "Heat Load(W): " + Round(rackObject(Rack_id).heatload(0), 2).ToString() + vbCrLf
                            Case 2
                                drackinfo += "Heat Load(lb-ft/sec): " + Round(rackObject(Rack_id).heatload(0), 2).ToString() + vbCrLf
                            Case 3
                                drackinfo += "Heat Load(hp): " + Round(rackObject(Rack_id).heatload(0), 2).ToString() + vbCrLf
                            Case 4
                                drackinfo += "Heat Load(Btu/h): " + Round(rackObject(Rack_id).heatload(0), 2).ToString() + vbCrLf
                            Case 5
                                drackinfo += "Heat Load(erg/s): " + Round(rackObject(Rack_id).heatload(0), 2).ToString() + vbCrLf
                        End Select
                    End If
                Else
                    ' For builder racks the value comes from heat_flux(id) instead of heatload. It
                    ' is rounded to 2 places first, passed through returntoWatt with unit 0,
                    ' converted by returnCCapUsingUnit to the code in heatloadunit(id), then
                    ' rounded again to 3 places. All six branches differ only in that code and in
                    ' the label.
                    Select Case rackObject(Rack_id).heatloadunit(id) '0 is for KW,1 for W,2 for lb-ft/sec,3 for hp,4 for Btu/h,5 for erg/s"
                        Case 0
                            Dim hlo As Double = (Round(rackObject(Rack_id).heat_flux(id), 2))
                            hlo = returnCCapUsingUnit(returntoWatt(hlo, 0), 0)
                            hlo = Round(hlo, 3)
                            drackinfo += "Heat Load(kW): " + hlo.ToString() + vbCrLf
                        Case 1
                            Dim hlo As Double = Round(rackObject(Rack_id).heat_flux(id), 2)
                            hlo = returnCCapUsingUnit(returntoWatt(hlo, 0), 1)
                            hlo = Round(hlo, 3)
                            drackinfo += "Heat Load(W): " + hlo.ToString() + vbCrLf
                        Case 2
                            Dim hlo As Double = (Round(rackObject(Rack_id).heat_flux(id), 2))
                            hlo = returnCCapUsingUnit(returntoWatt(hlo, 0), 2)
                            hlo = Round(hlo, 3)
                            drackinfo += "Heat Load(lb-ft/sec): " + hlo.ToString() + vbCrLf
                        Case 3
                            Dim hlo As Double = (Round(rackObject(Rack_id).heat_flux(id), 2))
                            hlo = returnCCapUsingUnit(returntoWatt(hlo, 0), 3)
                            hlo = Round(hlo, 3)
                            drackinfo += "Heat Load(hp): " + hlo.ToString() + vbCrLf
                        Case 4
                            Dim hlo As Double = (Round(rackObject(Rack_id).heat_flux(id), 2))
                            hlo = returnCCapUsingUnit(returntoWatt(hlo, 0), 4)
                            hlo = Round(hlo, 3)
                            drackinfo += "Heat Load(Btu/h): " + hlo.ToString() + vbCrLf
                        Case 5
                            Dim hlo As Double = (Round(rackObject(Rack_id).heat_flux(id), 2))
                            hlo = returnCCapUsingUnit(returntoWatt(hlo, 0), 5)
                            hlo = Round(hlo, 3)
                            drackinfo += "Heat Load(erg/s): " + hlo.ToString() + vbCrLf
                    End Select
                End If
            Else
                If (rackObject(Rack_id).inds) Then
                    ' Rise and drop values go through returntoKelvin and returntoFahDiff. Absolute
                    ' temperatures such as the thermostat and supply go through returntokelvinAbsolute
                    ' and returntoFah. Keep each pair together.
                    drackinfo += "Temp Rise(F): " + Round(returntoFahDiff(returntoKelvin(rackObject(Rack_id).tempRise(id), rackObject(Rack_id).tempRiseunit(id))), 2).ToString() + vbCrLf
                Else
                    ' Without per-unit data, entry 0 and its unit describe every unit in the
                    ' group.
                    drackinfo += "Temp Rise(F): " + Round(returntoFahDiff(returntoKelvin(rackObject(Rack_id).tempRise(0), rackObject(Rack_id).tempRiseunit(0))), 2).ToString() + vbCrLf
                End If
            End If
            ' Non-builder flow is converted to CFM from its stored unit. Math.Round with no digit
            ' count gives a whole number and rounds halves to even, so 12.5 shows as 12.
            If (rackObject(Rack_id).RackBuilderFlag = 0) Then
                If (rackObject(Rack_id).inds) Then
                    drackinfo += "CFM: " + Round(returntoCFM(rackObject(Rack_id).flowRate(id), rackObject(Rack_id).flowRateUnit(id))).ToString() + vbCrLf
                Else
                    drackinfo += "CFM: " + Round(returntoCFM(rackObject(Rack_id).flowRate(0), rackObject(Rack_id).flowRateUnit(0))).ToString() + vbCrLf
                End If
            Else
                ' Builder racks show flowRate(id) as stored, with no unit conversion, and always
                ' index by id even without per-unit data.
                drackinfo += "CFM: " + Round(rackObject(Rack_id).flowRate(id)).ToString() + vbCrLf
            End If

            'add cable % cutout area
            If (id > 0) Then
                If (rackObject(Rack_id).cable.cable(id) = True) Then
                    drackinfo += "Cable Cutout % Open Area: " + rackObject(Rack_id).cable.perflow(id).ToString() + vbCrLf
                End If
            End If
            ' Result values are printed rounded but not converted, so the Fahrenheit labels hold
            ' only if the results are stored in Fahrenheit.
            If checkforResultsFile() Then
                drackinfo += "-----------" + vbCrLf
                drackinfo += "Min Inlet Temp(F): " + Round(rackObject(Rack_id).min_itemp(id), 2).ToString() + vbCrLf
                drackinfo += "Max Inlet Temp(F): " + Round(rackObject(Rack_id).max_itemp(id), 2).ToString() + vbCrLf
                drackinfo += "Ave Inlet Temp(F): " + Round(rackObject(Rack_id).ave_itemp(id), 2).ToString() + vbCrLf
                drackinfo += "Exit Temp(F): " + Round(rackObject(Rack_id).outlet_temp(id), 2).ToString() + vbCrLf
                ' Only temperature-rise racks get a result heat load, because load-specified racks
                ' already listed theirs among the inputs.
                If rackObject(Rack_id).thermalCond <> 0 Then
                    drackinfo += "Heat Load(kW): " + Round(rackObject(Rack_id).heat_flux(id), 2).ToString() + vbCrLf
                End If
                'add cable % cutout area
                If (id > 0) Then
                    If (rackObject(Rack_id).cable.cable(id) = True) Then
                        ' The cutout flow goes through convertTOcfm rather than returntoCFM, since
                        ' coolscfm carries no unit field, and is rounded to a whole number.
                        drackinfo += "Avg Flow through Cable Cutout(CFM): " + Round(convertTOcfm(rackObject(Rack_id).cable.coolscfm(id))).ToString() + vbCrLf
                    End If
                End If
            End If
            ' The finished text replaces any earlier tooltip on DesignSurface2 through the shared
            ' tsk object.
            tsk.SetToolTip(DesignSurface2, drackinfo)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Builds the tooltip for the cooling unit at Crac_id and attaches it to DesignSurface1. Its
    ''' position uses XPos and YPos, each converted with its own unit field before the grid lookup.
    ''' </summary>
    Sub showToolTipForCrac()
        If DesignSurface1.SelectedObject Is Nothing Then
            Exit Sub
        End If

        Try
            Dim crackinfo, vbCrLf As String

            vbCrLf = Chr(13) & Chr(10)
            crackinfo = ""
            crackinfo += "Make: " + crackObject(Crac_id).cracLibType + vbCrLf
            crackinfo += "Model: " + crackObject(Crac_id).cracLib + vbCrLf
            crackinfo += "Name: " + crackObject(Crac_id).name + vbCrLf
            crackinfo += "Col: " + findtheColumn(returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit), returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)) + ", "
            crackinfo += "Row: " + findtheRow(returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit), returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)) + vbCrLf
            ' Airflow is converted from airFlowUnit to CFM and rounded to a whole number, halves
            ' to even.
            crackinfo += "CFM: " + Round(returntoCFM(crackObject(Crac_id).airFlow, crackObject(Crac_id).airFlowUnit)).ToString() + vbCrLf
            'Use Unit name for Heat Rejected
            If crackObject(Crac_id).ccSpec = 0 Then
                Select Case crackObject(Crac_id).heatRejecUnit
                    Case 0
                        crackinfo += "Cool Capacity(KW):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 1
                        crackinfo += "Cool Capacity(W):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 2
                        crackinfo += "Cool Capacity(lb-ft/sec):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 3
                        crackinfo += "Cool Capacity(hp):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 4
                        crackinfo += "Cool Capacity(Btu/h):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 5
                        crackinfo += "Cool Capacity(erg/s):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 6
                        crackinfo += "Cool Capacity(Tons):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                End Select
            End If
            ' ccSpec 1 shows the temperature drop as a difference, so it passes through the
            ' returntoKelvin and returntoFahDiff pair rather than the absolute conversions.
            If crackObject(Crac_id).ccSpec = 1 Then
                crackinfo += "Temp Drop(F):" + Round(returntoFahDiff(returntoKelvin(crackObject(Crac_id).tempDrop, crackObject(Crac_id).tempDropUnit)), 2).ToString() + vbCrLf
            End If
            ' ccSpec 2 prints only this heading, with no numbers.
            If crackObject(Crac_id).ccSpec = 2 Then
                crackinfo += "Performance Data" + vbCrLf
            End If
            If crackObject(Crac_id).ccSpec = 3 Then
                crackinfo += "Supply Temp(F): " + Round(returntoFah(returntokelvinAbsolute(crackObject(Crac_id).supTemp, crackObject(Crac_id).supTempUnit)), 2).ToString() + vbCrLf
            End If
            ' The thermostat line appears for every ccSpec except 2 and 3, so codes 0, 1 and any
            ' other value all get it.
            If crackObject(Crac_id).ccSpec <> 2 And crackObject(Crac_id).ccSpec <> 3 Then
                crackinfo += "Thermostat Temp:" + Round(returntoFah(returntokelvinAbsolute(crackObject(Crac_id).thermoStat, crackObject(Crac_id).thermoStatUnit)), 2).ToString() + vbCrLf
            End If
            ' The result block repeats the return and supply temperatures as stored, rounded to 2
            ' places, without unit conversion.
            If checkforResultsFile() Then
                crackinfo += "-----------" + vbCrLf
                crackinfo += "Return Temp(F):" + Round(crackObject(Crac_id).rtTemp, 2).ToString() + vbCrLf
                crackinfo += "Supply Temp(F):" + Round(crackObject(Crac_id).spTemp, 2).ToString() + vbCrLf
                If crackObject(Crac_id).ccSpec <> 0 Then
                    ' For any ccSpec other than 0, capacity is derived from results as mass_rate
                    ' times cp times the return-minus-supply temperature difference. Both
                    ' temperatures are converted with unit code 0, and the product goes through
                    ' returntoTon. A supply warmer than the return gives a negative value.
                    crackinfo += "Cool Capacity(Tons):" + Round(returntoTon(crackObject(Crac_id).mass_rate * cp * (returntokelvinAbsolute(crackObject(Crac_id).rtTemp, 0) - returntokelvinAbsolute(crackObject(Crac_id).spTemp, 0))), 2).ToString() + vbCrLf
                End If
            End If
            ' Only DesignSurface1 gets this text; the overload below sends the same text to
            ' DesignSurface2.
            tsk.SetToolTip(DesignSurface1, crackinfo)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the same cooling-unit text as the parameterless version and sets it on DesignSurface2
    ''' instead. It returns early when nothing is selected there, and the unit comes from the
    ''' Crac_id field.
    ''' </summary>
    Sub showToolTipForCrac(ByVal id As Integer)
        If DesignSurface2.SelectedObject Is Nothing Then
            Exit Sub
        End If
        Try
            Dim crackinfo, vbCrLf As String
            vbCrLf = Chr(13) & Chr(10)
            crackinfo = ""
            ' From here to the result block the lines match the DesignSurface1 version one for
            ' one, so a change to a label or a conversion must be made in both.
            crackinfo += "Make: " + crackObject(Crac_id).cracLibType + vbCrLf
            crackinfo += "Model: " + crackObject(Crac_id).cracLib + vbCrLf
            crackinfo += "Name: " + crackObject(Crac_id).name + vbCrLf
            crackinfo += "Col: " + findtheColumn(returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit), returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)) + ", "
            crackinfo += "Row: " + findtheRow(returntofeetindex(crackObject(Crac_id).XPos, crackObject(Crac_id).Xunit), returntofeetindex(crackObject(Crac_id).YPos, crackObject(Crac_id).Yunit)) + vbCrLf
            crackinfo += "CFM: " + Round(returntoCFM(crackObject(Crac_id).airFlow, crackObject(Crac_id).airFlowUnit)).ToString() + vbCrLf
            'Use Unit name for Heat Rejected
            If crackObject(Crac_id).ccSpec = 0 Then
                Select Case crackObject(Crac_id).heatRejecUnit
                    Case 0
                        crackinfo += "Cool Capacity(KW):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 1
                        crackinfo += "Cool Capacity(W):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 2
                        crackinfo += "Cool Capacity(lb-ft/sec):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 3
                        crackinfo += "Cool Capacity(hp):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 4
                        crackinfo += "Cool Capacity(Btu/h):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 5
                        crackinfo += "Cool Capacity(erg/s):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                    Case 6
                        crackinfo += "Cool Capacity(Tons):" + Round(crackObject(Crac_id).heatRejec, 2).ToString() + vbCrLf
                End Select
            End If
            If crackObject(Crac_id).ccSpec = 1 Then
                crackinfo += "Temp Drop(F):" + Round(returntoFahDiff(returntoKelvin(crackObject(Crac_id).tempDrop, crackObject(Crac_id).tempDropUnit)), 2).ToString() + vbCrLf
            End If
            If crackObject(Crac_id).ccSpec = 2 Then
                crackinfo += "Performance Data" + vbCrLf
            End If
            If crackObject(Crac_id).ccSpec = 3 Then
                crackinfo += "Supply Temp(F): " + Round(returntoFah(returntokelvinAbsolute(crackObject(Crac_id).supTemp, crackObject(Crac_id).supTempUnit)), 2).ToString() + vbCrLf
            End If
            If crackObject(Crac_id).ccSpec <> 2 And crackObject(Crac_id).ccSpec <> 3 Then
                crackinfo += "Thermostat Temp:" + Round(returntoFah(returntokelvinAbsolute(crackObject(Crac_id).thermoStat, crackObject(Crac_id).thermoStatUnit)), 2).ToString() + vbCrLf
            End If
            If checkforResultsFile() Then
                crackinfo += "-----------" + vbCrLf
                crackinfo += "Return Temp(F):" + Round(crackObject(Crac_id).rtTemp, 2).ToString() + vbCrLf
                crackinfo += "Supply Temp(F):" + Round(crackObject(Crac_id).spTemp, 2).ToString() + vbCrLf
                ' Same derived capacity as the other overload, added only when ccSpec is nonzero
                ' and a results file is present.
                If crackObject(Crac_id).ccSpec <> 0 Then
                    crackinfo += "Cool Capacity(Tons):" + Round(returntoTon(crackObject(Crac_id).mass_rate * cp * (returntokelvinAbsolute(crackObject(Crac_id).rtTemp, 0) - returntokelvinAbsolute(crackObject(Crac_id).spTemp, 0))), 2).ToString() + vbCrLf
                End If
            End If
            ' Any failure before this line leaves DesignSurface2's previous tooltip in place,
            ' because the Catch block is empty.
            tsk.SetToolTip(DesignSurface2, crackinfo)
        Catch ex As Exception

        End Try
    End Sub
#End Region


End Class
