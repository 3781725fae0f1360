' Keeps a selected CRAC unit's stored airflow, heat rejection, supply temperature and temperature
' drop consistent with the unit chosen in each dropdown. Each handler converts the stored value
' from its old unit into a base unit, then into the newly selected unit. It then records the new
' unit index and refreshes the matching text box. All four handlers act only when the design
' surface's selection is a CRAC, and they work on the crackObject entry at Crac_id.
Option Strict Off
Option Explicit On
Imports GraphicObjects
Imports WelvoroUtils
Imports VB = Microsoft.VisualBasic
Imports System
Imports WelvoroCOMPortLib
Imports Welvoro.CoolSim.Modeling
Imports Welvoro.CoolSim
Imports System.Drawing.Imaging
Imports PriroLio.CRACClasses
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Private Sub runMenu_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles runMenu.Click

    End Sub

    Private Sub editCrackairflowUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackairflowUnit.SelectedIndexChanged
        ' With no selection, or a selection that is not a CRAC, a dropdown change leaves the
        ' stored values untouched.
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                ' The inner call reads airFlowUnit before the next line overwrites it. If the two
                ' lines were swapped, the value would go from the new unit to the base and back,
                ' so its number would not change.
                crackObject(Crac_id).airFlow = returnFlowUsingUnit(returnFlowtoSi(crackObject(Crac_id).airFlow, crackObject(Crac_id).airFlowUnit), editCrackairflowUnit.SelectedIndex)
                crackObject(Crac_id).airFlowUnit = editCrackairflowUnit.SelectedIndex
                ' Only the displayed text is rounded, to three places, so the stored airflow keeps
                ' full precision. With Option Strict Off, the Double becomes text implicitly.
                editCrackairflowInput.Text = Math.Round(crackObject(Crac_id).airFlow, 3)
            End If
        End If


    End Sub

    Private Sub editCrackHeatRejecUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCrackHeatRejecUnit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                ' Uses the same old-unit-then-new-unit order as airflow, with watts as the base
                ' unit.
                crackObject(Crac_id).heatRejec = returnCCapUsingUnit(returntoWatt(crackObject(Crac_id).heatRejec, crackObject(Crac_id).heatRejecUnit), editCrackHeatRejecUnit.SelectedIndex)
                crackObject(Crac_id).heatRejecUnit = editCrackHeatRejecUnit.SelectedIndex
                editCrackHeatRejecInput.Text = Math.Round(crackObject(Crac_id).heatRejec, 3)
            End If
        End If
    End Sub

    Private Sub editCrackSupTempUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCrackSupTempUnit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                ' Supply temperature goes through the Absolute conversion pair, while the
                ' temperature drop below uses the other pair.
                crackObject(Crac_id).supTemp = returntempusingUnitAbsolute(returntokelvinAbsolute(crackObject(Crac_id).supTemp, crackObject(Crac_id).supTempUnit), editCrackSupTempUnit.SelectedIndex)
                crackObject(Crac_id).supTempUnit = editCrackSupTempUnit.SelectedIndex
                editCrackSupTempInput.Text = Math.Round(crackObject(Crac_id).supTemp, 2)
            End If
        End If
    End Sub

    Private Sub editCrackTempDropUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCrackTempDropUnit.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing = False Then
            If DesignSurface1.SelectedObject.Type = "CRAC" Then
                crackObject(Crac_id).tempDrop = returntempusingUnit(returntoKelvin(crackObject(Crac_id).tempDrop, crackObject(Crac_id).tempDropUnit), editCrackTempDropUnit.SelectedIndex)
                crackObject(Crac_id).tempDropUnit = editCrackTempDropUnit.SelectedIndex
                ' Both temperatures show two decimal places, against three for airflow and heat
                ' rejection.
                editCrackTempDropInput.Text = Math.Round(crackObject(Crac_id).tempDrop, 2)

            End If
        End If
    End Sub

End Class
