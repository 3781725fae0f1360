Imports System.Windows.Forms

Partial Public Class CRACPerformDataForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the dialog from CracSpeciModule, which the caller loads from the unit before
    ''' ShowDialog. Selecting CrackSpec fills the second column and data2 for the method, and
    ''' ShowVal then writes data1 and data2 into the shown boxes.
    ''' </summary>
    Private Sub CRACPerformDataForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AirflowInput.Text = CracSpeciModule.flowRate
        AirFlowUnit.SelectedIndex = CracSpeciModule.flowRateUnit
        editthermotemp.Text = CracSpeciModule.tstat
        editthermotempUnit.SelectedIndex = CracSpeciModule.tstatu
        retU.SelectedIndex = CracSpeciModule.retu
        If CracSpeciModule.num >= DataNum.Minimum And CracSpeciModule.num <= DataNum.Maximum Then
            DataNum.Value = CracSpeciModule.num
        End If
        CrackSpec.SelectedIndex = CracSpeciModule.method
        ' A Frontflow CRAC's CrackSpec handler returns at once, so the capacity unit is shown here,
        ' with heatU's handler off: the curve already is in that unit and is kept as it stands.
        RemoveHandler heatU.SelectedIndexChanged, AddressOf heatU_SelectedIndexChanged
        heatU.SelectedIndex = CracSpeciModule.heatu
        AddHandler heatU.SelectedIndexChanged, AddressOf heatU_SelectedIndexChanged
        DataNum_ValueChanged(DataNum, e)
        ShowVal()
    End Sub

    ''' <summary>
    ''' Shows the first DataNum boxes of each column and hides the others, keeping what they
    ''' hold. The boxes are read when the dialog is applied.
    ''' </summary>
    Private Sub DataNum_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataNum.ValueChanged
        Dim n As Integer = CInt(DataNum.Value)
        Dim i As Integer
        For i = 1 To CInt(DataNum.Maximum)
            For Each c As Control In Me.Controls.Find("airData" & i, True)
                c.Visible = (i <= n)
            Next
            For Each c As Control In Me.Controls.Find("heatData" & i, True)
                c.Visible = (i <= n)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the working return values (data1) and second-column values (data2) into the first
    ''' num boxes.
    ''' </summary>
    Private Sub ShowVal()
        Dim i As Integer
        For i = 0 To CracSpeciModule.num - 1
            If Not data1 Is Nothing AndAlso i < data1.Length Then
                For Each c As Control In Me.Controls.Find("airData" & (i + 1), True)
                    c.Text = data1(i)
                Next
            End If
            If Not data2 Is Nothing AndAlso i < data2.Length Then
                For Each c As Control In Me.Controls.Find("heatData" & (i + 1), True)
                    c.Text = data2(i)
                Next
            End If
        Next
    End Sub

End Class
