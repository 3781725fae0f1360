' Responds to a change of the capacity specification choice on the CRAC performance form. It
' switches which input panel and unit selector are visible, loads the stored values for the chosen
' quantity from CracSpeciModule into the shared text boxes, and records the choice. The index
' picks one of three module arrays (data4, data3 or data5) and sets CracSpeciModule.method to 0, 1
' or 2. The first num entries of that array are then copied into data2, so after a matched
' selection data2 holds the values of the quantity just chosen.
Imports System.Windows.Forms


Partial Public Class CRACPerformDataForm
    Inherits System.Windows.Forms.Form

#Region "制冷量制热量部分"
  '-制冷量制热量或制冷量时制热量单选框单击响应函数
  Private Sub CrackSpec_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CrackSpec.SelectedIndexChanged
    Dim harr, carr, tarr, totalcoolth, totalheatth, nOil, nHumidity As Single
    Dim charrg As Single
    Dim totheatload, ffan, ccoil, loadnum, j, dHumidity, dheatload, dcoolload, dsensheatload As Integer
    Dim sconeat As Single
    Dim sheatindex, tempdropindex, flowindex, typeindex, i, estimate, conv, wetset, steamset, addwet, dtemp As Integer
    Dim nspeci As Integer
    ' When frontflowvar is 1 the handler leaves at once, so the panels, the module method and
    ' data2 all keep their current state.
    If frontflowvar = 1 Then Exit Sub
    ' CInt throws for text that cannot convert to a number, which ends the handler before any
    ' panel changes.
    loadnum = CInt(DataNum.Text)
    nspeci = CrackSpec.SelectedIndex
    ' Resets the scrolled panel to its origin before the panels are swapped.
    Panel1.AutoScrollPosition = New Point(0, 0)
    ' An index outside 0 to 2, such as -1 when nothing is selected, matches no case: panels and
    ' data2 stay untouched and only fu is updated.
    Select Case nspeci
      Case 0 '选择"制热量"情况
        ' When the module's libcool flag is set, the inputs are disabled through
        ' enableInputsforCRAC, otherwise they are enabled; each case does the same with its own
        ' flag.
        If CracSpeciModule.libcool Then
          enableInputsforCRAC(False)
        Else
          enableInputsforCRAC(True)
        End If
        HeatPanel.Visible = True
        TempPanel.Visible = False
        tempDropPanel.Visible = False
        heatU.Visible = True
        heatU.SelectedIndex = CracSpeciModule.heatu
        tempU.Visible = False
        Dim st As String
        ' The cascade fills one more box for each step of num. With num = 6 it writes heatData1 to
        ' heatData6 from data4(0) to data4(5), and heatData7 to heatData10 keep their earlier
        ' text. With num below 4 no box is written.
        If CracSpeciModule.num = 4 Or CracSpeciModule.num = 5 Or CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then
          heatData1.Text = CracSpeciModule.data4(0)
          heatData2.Text = CracSpeciModule.data4(1)
          heatData3.Text = CracSpeciModule.data4(2)
          heatData4.Text = CracSpeciModule.data4(3)
        End If
        If CracSpeciModule.num = 5 Or CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData5.Text = CracSpeciModule.data4(4)
        If CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData6.Text = CracSpeciModule.data4(5)
        If CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData7.Text = CracSpeciModule.data4(6)
        If CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData8.Text = CracSpeciModule.data4(7)
        If CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData9.Text = CracSpeciModule.data4(8)
        If CracSpeciModule.num = 10 Then heatData10.Text = CracSpeciModule.data4(9)
        CracSpeciModule.method = 0
        ' For num = 0 this loop runs no times; otherwise it copies exactly num entries, so data4
        ' and data2 must each hold at least num elements.
        For j = 0 To CracSpeciModule.num - 1
          data2(j) = CracSpeciModule.data4(j)
        Next j

      Case 1 '选择"制冷量"情况
        If CracSpeciModule.libsuptemp Then
          enableInputsforCRAC(False)
        Else
          enableInputsforCRAC(True)
        End If
        HeatPanel.Visible = False
        TempPanel.Visible = True
        tempDropPanel.Visible = False
        tempU.Visible = True
        tempU.SelectedIndex = CracSpeciModule.tempu
        heatU.Visible = False
        ' The same heatData boxes serve all three quantities; in this case they receive the data3
        ' values.
        If CracSpeciModule.num = 4 Or CracSpeciModule.num = 5 Or CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then
          heatData1.Text = CracSpeciModule.data3(0)
          heatData2.Text = CracSpeciModule.data3(1)
          heatData3.Text = CracSpeciModule.data3(2)
          heatData4.Text = CracSpeciModule.data3(3)
        End If
        If CracSpeciModule.num = 5 Or CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData5.Text = CracSpeciModule.data3(4)
        If CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData6.Text = CracSpeciModule.data3(5)
        If CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData7.Text = CracSpeciModule.data3(6)
        If CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData8.Text = CracSpeciModule.data3(7)
        If CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData9.Text = CracSpeciModule.data3(8)
        If CracSpeciModule.num = 10 Then heatData10.Text = CracSpeciModule.data3(9)
        CracSpeciModule.method = 1
        For j = 0 To CracSpeciModule.num - 1
          data2(j) = CracSpeciModule.data3(j)
        Next j

      Case 2 '选择"温降"情况
        If CracSpeciModule.libtempdrop Then
          enableInputsforCRAC(False)
        Else
          enableInputsforCRAC(True)
        End If
        HeatPanel.Visible = False
        TempPanel.Visible = False
        tempDropPanel.Visible = True
        tempU.Visible = True
        ' The temperature-drop mode reuses the tempU selector, but indexes it with dropu instead
        ' of CracSpeciModule.tempu.
        tempU.SelectedIndex = dropu
        heatU.Visible = False
        ' This first check also accepts num from 11 to 13. In that case only the first four boxes
        ' are written, while the loop below still copies all num entries into data2.
        If CracSpeciModule.num = 4 Or CracSpeciModule.num = 5 Or CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Or CracSpeciModule.num = 11 Or CracSpeciModule.num = 12 Or CracSpeciModule.num = 13 Then
          heatData1.Text = CracSpeciModule.data5(0)
          heatData2.Text = CracSpeciModule.data5(1)
          heatData3.Text = CracSpeciModule.data5(2)
          heatData4.Text = CracSpeciModule.data5(3)
        End If
        If CracSpeciModule.num = 5 Or CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData5.Text = CracSpeciModule.data5(4)
        If CracSpeciModule.num = 6 Or CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData6.Text = CracSpeciModule.data5(5)
        If CracSpeciModule.num = 7 Or CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData7.Text = CracSpeciModule.data5(6)
        If CracSpeciModule.num = 8 Or CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData8.Text = CracSpeciModule.data5(7)
        If CracSpeciModule.num = 9 Or CracSpeciModule.num = 10 Then heatData9.Text = CracSpeciModule.data5(8)
        If CracSpeciModule.num = 10 Then heatData10.Text = CracSpeciModule.data5(9)
        CracSpeciModule.method = 2
        For j = 0 To CracSpeciModule.num - 1
          data2(j) = CracSpeciModule.data5(j)
        Next j
    End Select
    ' Runs after every selection, including one that matched no case, and stores the current air
    ' flow unit index in fu.
    fu = AirFlowUnit.SelectedIndex
  End Sub

#End Region


End Class
