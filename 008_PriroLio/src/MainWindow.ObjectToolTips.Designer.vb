Imports GraphicObjects
Imports GraphicObjects.MarqueeBorder
Imports GraphicObjects.GraphicsList
Imports System.Drawing.Drawing2D

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Private tsk As System.Windows.Forms.ToolTip
    Private Rack_id As Integer
    Private SupCool_id As Integer
    Private rackObject() As Rack
    Private SupCoolobject() As SupCool

    Friend WithEvents supTempUnit As System.Windows.Forms.ComboBox
    Friend WithEvents DesignSurface1 As GraphicObjects.DesignSurface
    Friend WithEvents DesignSurface2 As GraphicObjects.DesignSurface

    Public Sub showToolTipForDuct(ByVal DuctName As String)
        Dim tipText As String
        Dim ductIndex, subIndex, diffuserCount As Integer
        Dim avgTemp As Double
        If DesignSurface2.SelectedObject IsNot Nothing Then
            Try
                diffuserCount = 0
                avgTemp = 0
                Dim totalFlow As Double = 0
                Dim flowPerDiffuser As Double
                Dim newLine As String
                If ArrAllDuctInfo IsNot Nothing Then
                    For ductIndex = 0 To ArrAllDuctInfo.Count - 1
                        totalFlow = 0
                        Dim mainDuct As New MainDuctVO
                        mainDuct = CType(ArrAllDuctInfo(ductIndex), MainDuctVO)
                        If mainDuct IsNot Nothing Then
                            If mainDuct.Name = DuctName Then
                                diffuserCount = mainDuct.ArrDiffOnMain.Count
                                If mainDuct.ArrSubDuct IsNot Nothing Then
                                    For subIndex = 0 To mainDuct.ArrSubDuct.Count - 1
                                        Dim subDuct As New SubDuctVO
                                        subDuct = CType(mainDuct.ArrSubDuct(subIndex), SubDuctVO)
                                        diffuserCount = diffuserCount + subDuct.ArrDiffOnSub.Count
                                    Next
                                End If
                                avgTemp = 0
                                If mainDuct.ArrInlineCrackInfo IsNot Nothing Then
                                    For subIndex = 0 To mainDuct.ArrInlineCrackInfo.Count - 1
                                        Dim crackInfo As New InlineCrackInfoVO
                                        crackInfo = CType(mainDuct.ArrInlineCrackInfo(subIndex), InlineCrackInfoVO)
                                        avgTemp += crackInfo.FlowRate * crackInfo.Temprature
                                        totalFlow += crackInfo.FlowRate
                                    Next
                                    If totalFlow <> 0 Then avgTemp /= totalFlow
                                    If diffuserCount <> 0 Then totalFlow /= diffuserCount
                                End If
                                Exit For
                            End If
                        End If
                    Next
                End If
                flowPerDiffuser = totalFlow / 1.2185
                newLine = vbCrLf
                tipText = ""
                tipText = tipText & "Name : " & DuctName & newLine
                tipText = tipText & "No Of Diffusers : " & diffuserCount.ToString() & newLine
                flowPerDiffuser = CDbl(Math.Round(returntoCFM(flowPerDiffuser, 1)).ToString())
                tipText = tipText & "Flowrate per Diffuser (CFM) : " & Math.Round(flowPerDiffuser, 3).ToString() & newLine
                tipText = tipText & "Temprature per Diffuser (F) : " & Math.Round(returntoFah(returntoKelvin(avgTemp, 1)), 2).ToString() & newLine
                tsk.SetToolTip(DesignSurface2, tipText)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub showToolTipForRack(ByVal id As Integer)
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Try
                Dim tipText As String
                Dim newLine As String = vbCrLf
                tipText = ""
                tipText = tipText & "Name: " & rackObject(Rack_id).name & newLine
                tipText = tipText & "Rack No.: " & (id + 1).ToString() & newLine
                If rackObject(Rack_id).rackAlign = 0 Then
                    tipText = tipText & "Col: " & findtheColumn(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) + id * returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit), returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit)) & ", "
                    tipText = tipText & "Row: " & findtheRow(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit) + id * returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit), returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit)) & newLine
                Else
                    tipText = tipText & "Col: " & findtheColumn(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) + id * returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)) & ", "
                    tipText = tipText & "Row: " & findtheRow(returntofeetindex(rackObject(Rack_id).xPos, rackObject(Rack_id).xunit), returntofeetindex(rackObject(Rack_id).zPos, rackObject(Rack_id).zunit) + id * returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)) & newLine
                End If
                If rackObject(Rack_id).thermalCond = 0 Then
                    If rackObject(Rack_id).inds Then
                        Select Case rackObject(Rack_id).heatloadunit(id)
                            Case 0
                                tipText = tipText & "Heat Load(kW): " & Math.Round(rackObject(Rack_id).heatload(id), 2).ToString() & newLine
                            Case 1
                                tipText = tipText & "Heat Load(W): " & Math.Round(rackObject(Rack_id).heatload(id), 2).ToString() & newLine
                            Case 2
                                tipText = tipText & "Heat Load(lb-ft/sec): " & Math.Round(rackObject(Rack_id).heatload(id), 2).ToString() & newLine
                            Case 3
                                tipText = tipText & "Heat Load(hp): " & Math.Round(rackObject(Rack_id).heatload(id), 2).ToString() & newLine
                            Case 4
                                tipText = tipText & "Heat Load(Btu/h): " & Math.Round(rackObject(Rack_id).heatload(id), 2).ToString() & newLine
                            Case 5
                                tipText = tipText & "Heat Load(erg/s): " & Math.Round(rackObject(Rack_id).heatload(id), 2).ToString() & newLine
                        End Select
                    Else
                        Select Case rackObject(Rack_id).heatloadunit(0)
                            Case 0
                                tipText = tipText & "Heat Load(kW): " & Math.Round(rackObject(Rack_id).heatload(0), 2).ToString() & newLine
                            Case 1
                                tipText = tipText & "Heat Load(W): " & Math.Round(rackObject(Rack_id).heatload(0), 2).ToString() & newLine
                            Case 2
                                tipText = tipText & "Heat Load(lb-ft/sec): " & Math.Round(rackObject(Rack_id).heatload(0), 2).ToString() & newLine
                            Case 3
                                tipText = tipText & "Heat Load(hp): " & Math.Round(rackObject(Rack_id).heatload(0), 2).ToString() & newLine
                            Case 4
                                tipText = tipText & "Heat Load(Btu/h): " & Math.Round(rackObject(Rack_id).heatload(0), 2).ToString() & newLine
                            Case 5
                                tipText = tipText & "Heat Load(erg/s): " & Math.Round(rackObject(Rack_id).heatload(0), 2).ToString() & newLine
                        End Select
                    End If
                Else
                    If rackObject(Rack_id).inds Then
                        tipText = tipText & "Temp Rise(F): " & Math.Round(returntoFahDiff(returntoKelvin(rackObject(Rack_id).tempRise(id), rackObject(Rack_id).tempRiseunit(id))), 2).ToString() & newLine
                    Else
                        tipText = tipText & "Temp Rise(F): " & Math.Round(returntoFahDiff(returntoKelvin(rackObject(Rack_id).tempRise(0), rackObject(Rack_id).tempRiseunit(0))), 2).ToString() & newLine
                    End If
                End If
                If rackObject(Rack_id).inds Then
                    tipText = tipText & "CFM: " & Math.Round(returntoCFM(rackObject(Rack_id).flowRate(id), rackObject(Rack_id).flowRateUnit(id))).ToString() & newLine
                Else
                    tipText = tipText & "CFM: " & Math.Round(returntoCFM(rackObject(Rack_id).flowRate(0), rackObject(Rack_id).flowRateUnit(0))).ToString() & newLine
                End If
                If rackObject(Rack_id).cable.cable(id) Then
                    tipText = tipText & "Cable Cutout % Open Area: " & rackObject(Rack_id).cable.perflow(id).ToString() & newLine
                End If
                If checkforResultsFile() Then
                    tipText = tipText & "-----------" & newLine
                    tipText = tipText & "Min Inlet Temp(F): " & Math.Round(rackObject(Rack_id).min_itemp(id), 2).ToString() & newLine
                    tipText = tipText & "Max Inlet Temp(F): " & Math.Round(rackObject(Rack_id).max_itemp(id), 2).ToString() & newLine
                    tipText = tipText & "Ave Inlet Temp(F): " & Math.Round(rackObject(Rack_id).ave_itemp(id), 2).ToString() & newLine
                    tipText = tipText & "Exit Temp(F): " & Math.Round(rackObject(Rack_id).outlet_temp(id), 2).ToString() & newLine
                    If rackObject(Rack_id).thermalCond <> 0 Then
                        tipText = tipText & "Heat Load(kW): " & Math.Round(rackObject(Rack_id).heat_flux(id), 2).ToString() & newLine
                    End If
                    If rackObject(Rack_id).cable.cable(id) Then
                        tipText = tipText & "Avg Flow through Cable Cutout(CFM): " & Math.Round(convertTOcfm(rackObject(Rack_id).cable.coolscfm(id))).ToString() & newLine
                    End If
                End If
                tsk.SetToolTip(DesignSurface1, tipText)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub showToolTipForsupcool(ByVal id As Integer)
        If DesignSurface1.SelectedObject IsNot Nothing Then
            Try
                Dim tipText As String
                Dim newLine As String = vbCrLf
                tipText = ""
                If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                    tipText = tipText & "Make: Liebert-XDV" & newLine
                    tipText = tipText & "Model: XDV" & newLine
                    If SupCoolobject(SupCool_id).XDV.stacked Then
                        tipText = tipText & "Stacked" & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                    tipText = tipText & "Make: Liebert-XDO" & newLine
                    tipText = tipText & "Model: XDO" & newLine
                End If
                tipText = tipText & "Name: " & SupCoolobject(SupCool_id).name & newLine
                tipText = tipText & "SupCool No.: " & (id + 1).ToString() & newLine
                If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                    If SupCoolobject(SupCool_id).align = 0 Then
                        tipText = tipText & "Col: " & findtheColumn(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit) + id * 2.0, returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)) & ", "
                        tipText = tipText & "Row: " & findtheRow(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit) + id * 2.0, returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)) & newLine
                    Else
                        tipText = tipText & "Col: " & findtheColumn(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit) + id * 2.0) & ", "
                        tipText = tipText & "Row: " & findtheRow(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit) + id * 2.0) & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                    If SupCoolobject(SupCool_id).align = 0 Then
                        tipText = tipText & "Col: " & findtheColumn(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit) + id * 2.0, returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)) & ", "
                        tipText = tipText & "Row: " & findtheRow(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit) + id * 2.0, returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)) & newLine
                    Else
                        tipText = tipText & "Col: " & findtheColumn(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit) + id * 2.0) & ", "
                        tipText = tipText & "Row: " & findtheRow(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit) + id * 2.0) & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).coolSpec = 0 Then
                    If SupCoolobject(SupCool_id).inds Then
                        tipText = tipText & "Cool Capacity(kW): " & Math.Round(returntoWatt(SupCoolobject(SupCool_id).coolCap(id), SupCoolobject(SupCool_id).coolCapUnit(id)) / 1000.0, 2).ToString() & newLine
                    Else
                        tipText = tipText & "Cool Capacity(kW): " & Math.Round(returntoWatt(SupCoolobject(SupCool_id).coolCap(0), SupCoolobject(SupCool_id).coolCapUnit(0)) / 1000.0, 2).ToString() & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).coolSpec = 1 Then
                    If SupCoolobject(SupCool_id).inds Then
                        tipText = tipText & "Temp Drop(F): " & Math.Round(returntoFahDiff(returntoKelvin(SupCoolobject(SupCool_id).tempDrop(id), SupCoolobject(SupCool_id).tempDropUnit(id))), 2).ToString() & newLine
                    Else
                        tipText = tipText & "Temp Drop(F): " & Math.Round(returntoFahDiff(returntoKelvin(SupCoolobject(SupCool_id).tempDrop(0), SupCoolobject(SupCool_id).tempDropUnit(0))), 2).ToString() & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).coolSpec = 2 Then
                    tipText = tipText & "Perform Data " & newLine
                End If
                If SupCoolobject(SupCool_id).coolSpec = 3 Then
                    If SupCoolobject(SupCool_id).inds Then
                        tipText = tipText & "Supply Temp(F): " & Math.Round(returntoFahDiff(returntoKelvin(SupCoolobject(SupCool_id).supTemp(id), SupCoolobject(SupCool_id).supTempUnit(id))), 2).ToString() & newLine
                    Else
                        tipText = tipText & "Supply Temp(F): " & Math.Round(returntoFahDiff(returntoKelvin(SupCoolobject(SupCool_id).supTemp(0), SupCoolobject(SupCool_id).supTempUnit(0))), 2).ToString() & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).inds Then
                    tipText = tipText & "CFM: " & Math.Round(returntoCFM(SupCoolobject(SupCool_id).flowRate(id), SupCoolobject(SupCool_id).flowRateUnit(id))).ToString() & newLine
                Else
                    tipText = tipText & "CFM: " & Math.Round(returntoCFM(SupCoolobject(SupCool_id).flowRate(0), SupCoolobject(SupCool_id).flowRateUnit(0))).ToString() & newLine
                End If
                If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                    If checkforResultsFile() Then
                        tipText = tipText & "-----------" & newLine
                        tipText = tipText & "Avg Return Temp(F): " & Math.Round(SupCoolobject(SupCool_id).XDV.rtTemp(id), 2).ToString() & newLine
                        tipText = tipText & "Avg Supply Temp(F): " & Math.Round(SupCoolobject(SupCool_id).XDV.spTemp(id), 2).ToString() & newLine
                        tipText = tipText & "Cool Capacity(kW): " & Math.Round(SupCoolobject(SupCool_id).XDV.flux(id), 2).ToString() & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                    If checkforResultsFile() Then
                        tipText = tipText & "-----------" & newLine
                        tipText = tipText & "Avg Return Temp(F): " & Math.Round(SupCoolobject(SupCool_id).XDO.rtTemp(id), 2).ToString() & newLine
                        tipText = tipText & "Avg Supply Temp(F): " & Math.Round(SupCoolobject(SupCool_id).XDO.spTemp(id), 2).ToString() & newLine
                        tipText = tipText & "Cool Capacity(kW): " & Math.Round(SupCoolobject(SupCool_id).XDO.flux(id), 2).ToString() & newLine
                    End If
                End If
                tsk.SetToolTip(DesignSurface1, tipText)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub showToolTipForsupcool(ByVal id As Integer, ByVal id2 As Integer)
        If DesignSurface2.SelectedObject IsNot Nothing Then
            Try
                Dim tipText As String
                Dim newLine As String = vbCrLf
                tipText = ""
                If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                    tipText = tipText & "Make: Liebert-XDV" & newLine
                    tipText = tipText & "Model: XDV" & newLine
                    If SupCoolobject(SupCool_id).XDV.stacked Then
                        tipText = tipText & "Stacked" & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                    tipText = tipText & "Make: Liebert-XDO" & newLine
                    tipText = tipText & "Model: XDO" & newLine
                End If
                tipText = tipText & "Name: " & SupCoolobject(SupCool_id).name & newLine
                tipText = tipText & "SupCool No.: " & (id + 1).ToString() & newLine
                If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                    If SupCoolobject(SupCool_id).align = 0 Then
                        tipText = tipText & "Col: " & findtheColumn(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit) + id * 2.0, returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)) & ", "
                        tipText = tipText & "Row: " & findtheRow(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit) + id * 2.0, returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit)) & newLine
                    Else
                        tipText = tipText & "Col: " & findtheColumn(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit) + id * 2.0) & ", "
                        tipText = tipText & "Row: " & findtheRow(returntofeetindex(SupCoolobject(SupCool_id).XDV.sx, SupCoolobject(SupCool_id).XDV.sxunit), returntofeetindex(SupCoolobject(SupCool_id).XDV.sz, SupCoolobject(SupCool_id).XDV.szunit) + id * 2.0) & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                    If SupCoolobject(SupCool_id).align = 0 Then
                        tipText = tipText & "Col: " & findtheColumn(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit) + id * 2.0, returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)) & ", "
                        tipText = tipText & "Row: " & findtheRow(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit) + id * 2.0, returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit)) & newLine
                    Else
                        tipText = tipText & "Col: " & findtheColumn(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit) + id * 2.0) & ", "
                        tipText = tipText & "Row: " & findtheRow(returntofeetindex(SupCoolobject(SupCool_id).XDO.sx, SupCoolobject(SupCool_id).XDO.sxunit), returntofeetindex(SupCoolobject(SupCool_id).XDO.sz, SupCoolobject(SupCool_id).XDO.szunit) + id * 2.0) & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).coolSpec = 0 Then
                    If SupCoolobject(SupCool_id).inds Then
                        tipText = tipText & "Cool Capacity(kW): " & Math.Round(returntoWatt(SupCoolobject(SupCool_id).coolCap(id), SupCoolobject(SupCool_id).coolCapUnit(id)) / 1000.0, 2).ToString() & newLine
                    Else
                        tipText = tipText & "Cool Capacity(kW): " & Math.Round(returntoWatt(SupCoolobject(SupCool_id).coolCap(0), SupCoolobject(SupCool_id).coolCapUnit(0)) / 1000.0, 2).ToString() & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).coolSpec = 1 Then
                    If SupCoolobject(SupCool_id).inds Then
                        tipText = tipText & "Temp Drop(F): " & Math.Round(returntoFahDiff(returntoKelvin(SupCoolobject(SupCool_id).tempDrop(id), SupCoolobject(SupCool_id).tempDropUnit(id))), 2).ToString() & newLine
                    Else
                        tipText = tipText & "Temp Drop(F): " & Math.Round(returntoFahDiff(returntoKelvin(SupCoolobject(SupCool_id).tempDrop(0), SupCoolobject(SupCool_id).tempDropUnit(0))), 2).ToString() & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).coolSpec = 2 Then
                    tipText = tipText & "Perform Data " & newLine
                End If
                If SupCoolobject(SupCool_id).coolSpec = 3 Then
                    If SupCoolobject(SupCool_id).inds Then
                        tipText = tipText & "Supply Temp(F): " & Math.Round(returntoFahDiff(returntoKelvin(SupCoolobject(SupCool_id).supTemp(id), SupCoolobject(SupCool_id).supTempUnit(id))), 2).ToString() & newLine
                    Else
                        tipText = tipText & "Supply Temp(F): " & Math.Round(returntoFahDiff(returntoKelvin(SupCoolobject(SupCool_id).supTemp(0), SupCoolobject(SupCool_id).supTempUnit(0))), 2).ToString() & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).inds Then
                    tipText = tipText & "CFM: " & Math.Round(returntoCFM(SupCoolobject(SupCool_id).flowRate(id), SupCoolobject(SupCool_id).flowRateUnit(id))).ToString() & newLine
                Else
                    tipText = tipText & "CFM: " & Math.Round(returntoCFM(SupCoolobject(SupCool_id).flowRate(0), SupCoolobject(SupCool_id).flowRateUnit(0))).ToString() & newLine
                End If
                If SupCoolobject(SupCool_id).make = SupCoolList.XDV Then
                    If checkforResultsFile() Then
                        tipText = tipText & "-----------" & newLine
                        tipText = tipText & "Avg Return Temp(F): " & Math.Round(SupCoolobject(SupCool_id).XDV.rtTemp(id), 2).ToString() & newLine
                        tipText = tipText & "Avg Supply Temp(F): " & Math.Round(SupCoolobject(SupCool_id).XDV.spTemp(id), 2).ToString() & newLine
                        tipText = tipText & "Cool Capacity(kW): " & Math.Round(SupCoolobject(SupCool_id).XDV.flux(id), 2).ToString() & newLine
                    End If
                End If
                If SupCoolobject(SupCool_id).make = SupCoolList.XDO Then
                    If checkforResultsFile() Then
                        tipText = tipText & "-----------" & newLine
                        tipText = tipText & "Avg Return Temp(F): " & Math.Round(SupCoolobject(SupCool_id).XDO.rtTemp(id), 2).ToString() & newLine
                        tipText = tipText & "Avg Supply Temp(F): " & Math.Round(SupCoolobject(SupCool_id).XDO.spTemp(id), 2).ToString() & newLine
                        tipText = tipText & "Cool Capacity(kW): " & Math.Round(SupCoolobject(SupCool_id).XDO.flux(id), 2).ToString() & newLine
                    End If
                End If
                tsk.SetToolTip(DesignSurface2, tipText)
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
