Imports System.Windows.Forms

Partial Public Class PerformanceDataForm
    Inherits Form

    ''' <summary>
    ''' Absolute temperature to kelvin, rounded to 5 decimals, as in CRACPerformDataForm.
    ''' </summary>
    Public Function returntokelvinAbsolute(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0 'F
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
    ''' Fills the dialog from SupCoolSpeciModule, which the caller loads from the unit before
    ''' ShowDialog. Selecting SupCoolSpec fills the second column for the method.
    ''' </summary>
    Private Sub PerformanceDataForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AirflowInput.Text = SupCoolSpeciModule.supflowRate
        AirFlowUnit.SelectedIndex = SupCoolSpeciModule.supflowRateUnit
        editthermotemp.Text = SupCoolSpeciModule.suptstat
        editthermotempUnit.SelectedIndex = SupCoolSpeciModule.suptstatu
        retU.SelectedIndex = SupCoolSpeciModule.supretu
        If SupCoolSpeciModule.supdatanum >= DataNum.Minimum And SupCoolSpeciModule.supdatanum <= DataNum.Maximum Then
            DataNum.Value = SupCoolSpeciModule.supdatanum
        End If
        SupCoolSpec.SelectedIndex = SupCoolSpeciModule.supmethod
        DataNum_ValueChanged(DataNum, e)
    End Sub

    ''' <summary>
    ''' Shows the first DataNum boxes of each column and hides the others, and writes the stored
    ''' return temperatures and second-column values into them, as CRACPerformDataForm's ShowVal
    ''' does. The boxes are read when the dialog is applied.
    ''' </summary>
    Private Sub DataNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataNum.ValueChanged
        Dim n As Integer = CInt(DataNum.Value)
        Dim i As Integer
        For i = 1 To CInt(DataNum.Maximum)
            For Each c As Control In Me.Controls.Find("airData" & i, True)
                c.Visible = (i <= n)
                If i <= SupCoolSpeciModule.supdatanum AndAlso Not SupCoolSpeciModule.supdata1 Is Nothing AndAlso i <= SupCoolSpeciModule.supdata1.Length Then
                    c.Text = SupCoolSpeciModule.supdata1(i - 1)
                End If
            Next
            For Each c As Control In Me.Controls.Find("heatData" & i, True)
                c.Visible = (i <= n)
                If i <= SupCoolSpeciModule.supdatanum AndAlso Not SupCoolSpeciModule.supdata2 Is Nothing AndAlso i <= SupCoolSpeciModule.supdata2.Length Then
                    c.Text = SupCoolSpeciModule.supdata2(i - 1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The boxes on the panel draw themselves; the panel has nothing of its own to paint.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
    End Sub

    ''' <summary>
    ''' The first return temperature is read with the others when the dialog is applied.
    ''' </summary>
    Private Sub airData1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles airData1.TextChanged
    End Sub

    Private Sub cancelBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        ' When shown via ShowDialog, this closes the form and returns Cancel.
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
