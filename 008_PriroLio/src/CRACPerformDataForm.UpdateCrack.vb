Partial Public Class CRACPerformDataForm
    Inherits Form

    ''' <summary>
    ''' Copies the form's entries into CracSpeciModule as the cooling unit's specification. It first
    ''' seeds the three curves (data3, data4, data5) from CracDataModule, then replaces the one
    ''' chosen by method with the entered values. The function is declared without a return type, so
    ''' it returns Object. Every path that completes returns True, and failures surface as
    ''' exceptions, not as False.
    ''' </summary>
    Public Function UpdateCrack()
        ' Nothing here checks that AirflowInput holds a number. Any conversion follows how
        ' flowRate is declared, and because this is the first assignment in the method, a
        ' conversion failure here would stop the call before any other field of CracSpeciModule
        ' changes.
        CracSpeciModule.flowRate = AirflowInput.Text
        ' Units are stored as list positions, not as text. Reordering the items of AirFlowUnit,
        ' editthermotempUnit, retU, heatU or tempU therefore changes the meaning of stored values.
        CracSpeciModule.flowRateUnit = AirFlowUnit.SelectedIndex
        ' method decides which curve the second column fills: 0 is heat (data4), 1 is temperature
        ' (data3) and 2 is drop (data5), as applied in the final loop. SelectedIndex is -1 when
        ' nothing is selected.
        CracSpeciModule.method = CrackSpec.SelectedIndex
        ' CDbl before CInt lets text such as "8.0" through. CInt then rounds halves to even, so
        ' "4.5" gives 4 and "5.5" gives 6. Empty or non-numeric text throws InvalidCastException
        ' here. In that case flowRate, flowRateUnit and method are already updated, and everything
        ' after keeps its old value.
        CracSpeciModule.num = CInt(CDbl(DataNum.Text))
        ' The thermostat text is stored only once DataNum has converted, because a failing
        ' conversion on the line before ends the method first. Like flowRate, it is taken as
        ' typed, with no range check in this method.
        CracSpeciModule.tstat = editthermotemp.Text
        ' tstatu is another list position. It becomes -1 when editthermotempUnit has nothing
        ' selected, and nothing in this method replaces -1 with a default.
        CracSpeciModule.tstatu = editthermotempUnit.SelectedIndex

        ' ReDim without Preserve drops every earlier entry, so nothing from a previous call
        ' survives in these arrays. Visual Basic bounds are inclusive, so each array gets num + 1
        ' slots (indices 0 to num), and the loops below fill only 0 to num - 1.
        ReDim CracSpeciModule.data1(CracSpeciModule.num)
        ' data2 collects the second column of entries. The Select Case fills it, and the final
        ' loop then copies it into one curve, so it must be resized before both. A num of -1 gives
        ' every array here zero elements and the method returns True with nothing filled. A num of
        ' -2 or less makes these ReDim statements throw an exception after flowRate, method, num
        ' and tstat are already stored.
        ReDim CracSpeciModule.data2(CracSpeciModule.num)
        ' data3 is cleared here and reseeded from CracDataModule below. After the call, its
        ' indices below num hold default points or, with method 1, entered values. Index num keeps
        ' the element type's default value.
        ReDim CracSpeciModule.data3(CracSpeciModule.num)
        ' data4 follows the same pattern as data3. It is reseeded from the defaults below and
        ' replaced by entered values only when method is 0.
        ReDim CracSpeciModule.data4(CracSpeciModule.num)
        ' data5 is likewise reseeded from the defaults, and only method 2 replaces its first num
        ' entries with entered values.
        ReDim CracSpeciModule.data5(CracSpeciModule.num)
        ' atu, hru, stu and tdu are resized and cleared here but not filled anywhere in this
        ' method, so afterwards they hold only default values.
        ReDim CracSpeciModule.atu(CracSpeciModule.num)
        ReDim CracSpeciModule.hru(CracSpeciModule.num)
        ReDim CracSpeciModule.stu(CracSpeciModule.num)
        ReDim CracSpeciModule.tdu(CracSpeciModule.num)
        ' i is shared by every loop below. Each For statement sets its own start value, so no loop
        ' depends on where an earlier loop left i.
        Dim i As Integer
        ' Default curve points come from CracDataModule. If more points are requested than it
        ' holds, its points are copied in order and its last point is repeated for the rest. For
        ' example, 5 defaults and num 8 give indices 0 to 4 copied, and 5, 6 and 7 all equal to
        ' default index 4. This branch reads index CracDataModule.num - 1, so it needs
        ' CracDataModule.num of at least 1.
        If CracSpeciModule.num > CracDataModule.num Then
            ' The test is strictly greater. With 8 default points, num 8 goes to the Else branch,
            ' while num 9 comes here, copies indices 0 to 7 and pads index 8. This loop reads
            ' CracDataModule's data3, data4 and data5 at the same index, so each of them needs at
            ' least CracDataModule.num entries.
            For i = 0 To CracDataModule.num - 1
                ' All three curves are seeded in the same pass. When method is 1, every data3
                ' entry written here is overwritten by the final loop, because that loop covers
                ' the same indices 0 to num - 1. The same holds for data4 with method 0 and for
                ' data5 with method 2, so only the two curves the method does not choose keep
                ' these seeded values.
                CracSpeciModule.data3(i) = CracDataModule.data3(i)
                CracSpeciModule.data4(i) = CracDataModule.data4(i)
                CracSpeciModule.data5(i) = CracDataModule.data5(i)
            Next
            ' Starts at the first index that has no default point of its own.
            For i = CracDataModule.num To CracSpeciModule.num - 1
                ' With 3 default points and num 6, CracDataModule.num - 1 is 2. data3(3), data3(4)
                ' and data3(5) therefore all take default data3(2), so past its last default point
                ' the curve repeats that point's value.
                CracSpeciModule.data3(i) = CracDataModule.data3(CracDataModule.num - 1)
                ' data4 is padded from the same last default index as data3, so the padded tail of
                ' each curve stays aligned point for point with the other two.
                CracSpeciModule.data4(i) = CracDataModule.data4(CracDataModule.num - 1)
                CracSpeciModule.data5(i) = CracDataModule.data5(CracDataModule.num - 1)
            Next
        Else
            ' If num is no larger than the default count, only the first num default points are
            ' taken and the remaining defaults are ignored.
            For i = 0 To CracSpeciModule.num - 1
                ' A num equal to CracDataModule.num also lands here and copies every default
                ' point. When num is 0 or -1, the loop body never runs, because a For whose end
                ' value is below its start does not execute. The curves then keep only what ReDim
                ' gave them.
                CracSpeciModule.data3(i) = CracDataModule.data3(i)
                CracSpeciModule.data4(i) = CracDataModule.data4(i)
                ' After this branch, index k of data3, data4 and data5 comes from default index k
                ' for every k below num. The final loop relies on that alignment when it swaps out
                ' a single curve.
                CracSpeciModule.data5(i) = CracDataModule.data5(i)
            Next
        End If
        ' Only counts 4 to 25 have a Case. Any other num matches nothing, so data1 and data2 stay
        ' at their ReDim defaults, and retu, heatu, tempu and dropu keep whatever they held before
        ' this call.
        Select Case CracSpeciModule.num
            ' Four is the smallest count with a Case. Counts 1 to 3 still get their curves seeded
            ' from the defaults, but data2 stays empty. For num 4 with method 0, heatData1 to
            ' heatData4 go to data2(0) to data2(3), and the final loop moves them into data4(0) to
            ' data4(3). data4(4), the extra slot from ReDim, keeps its default value.
            Case 4
                ' Entry k of each column comes from the text box numbered k + 1, so airData1 fills
                ' index 0. Each Case reads exactly num boxes per column, and boxes beyond num are
                ' ignored.
                CracSpeciModule.data1(0) = airData1.Text
                ' data1 collects the first column, but nothing later in this method reads it. No
                ' curve written here depends on the airData boxes.
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                ' The final loop reads exactly the data2 entries written in this Case. Each
                ' heatData box therefore reaches the chosen curve at an index one lower than its
                ' own number.
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                ' retu is stored for every count in range, whatever the method.
                CracSpeciModule.retu = retU.SelectedIndex
                ' Only the unit field that belongs to the chosen method is updated. The other two
                ' unit fields keep their earlier values.
                If CracSpeciModule.method = 0 Then
                    ' heatu pairs with method 0, the method whose entries end up in data4. With
                    ' method 0 and nothing selected in heatU, heatu becomes -1.
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                ' When method is -1, none of these three tests match. heatu, tempu and dropu then
                ' all keep their values from before the call, even though retu was replaced just
                ' above.
                If CracSpeciModule.method = 1 Then
                    ' tempu pairs with method 1, whose entries replace data3 in the final loop.
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                ' Method 2 pairs with dropu here and with data5 in the final loop.
                If CracSpeciModule.method = 2 Then
                    ' The drop unit is read from tempU, the same list used for method 1, so
                    ' tempU's item order defines both the temperature and the drop units.
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Five adds airData5 and heatData5 at index 4. With exactly 5 default points, the Else
            ' branch copied every default. For method 2, data5(0) to data5(4) then become
            ' heatData1 to heatData5, while data3 and data4 match the defaults exactly.
            Case 5
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.retu = retU.SelectedIndex
                ' Each Case repeats the same three unit tests. Since method holds one value, at
                ' most one of heatu, tempu and dropu changes per call.
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Six boxes per column. If CracDataModule holds only 4 points, curve indices 4 and 5
            ' were padded with default index 3. The method then decides which padded curve
            ' heatData1 to heatData6 replace, and the other two keep the repeated value at indices
            ' 4 and 5.
            Case 6
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' With num 7, the arrays have bounds 0 to 7. This Case writes data1(0) to data1(6) and
            ' data2(0) to data2(6). Index 7 is never written, here or by any loop, and stays at
            ' the element default.
            Case 7
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' For num 8 and method 1, heatData8 lands in data2(7) and then in data3(7), the last
            ' curve point in use. airData8 fills data1(7) but, like the rest of data1, is not
            ' copied to any curve in this method.
            Case 8
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Nine boxes. A DataNum text of "8.6" also reaches this Case, because CDbl gives 8.6
            ' and CInt rounds it to 9, even though the entered count was not a whole number.
            Case 9
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Ten boxes. The unit lines at the end of each Case are identical for every count, so
            ' any change to how units are read has to be made in all twenty-two Cases from 4 to
            ' 25.
            Case 10
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If
            ' Eleven boxes. For num 11 and method 0, data4 gets heatData1 to heatData11 at indices
            ' 0 to 10. data3 and data5 keep whatever the default fill gave them at those indices.
            Case 11
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Twelve boxes. Each Case repeats the lines of the count below it and adds one pair.
            ' Case 12 reads airData1 to airData12 and heatData1 to heatData12, so airData13 and
            ' later boxes are not read even if they hold text.
            Case 12
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If
            ' Thirteen boxes. With num 13, data1 and data2 have 14 slots, and the 13 written here
            ' are indices 0 to 12. The final loop reads data2(0) to data2(12) only.
            Case 13
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Fourteen boxes. For num 14 with method 1, data3(13) ends up with the entry from
            ' heatData14, and data4(13) and data5(13) keep the default value that the seeding step
            ' placed there.
            Case 14
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                ' The lowercase d in airdata14 and several later names has no effect on which
                ' member is read, because Visual Basic matches identifiers without regard to case.
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Fifteen boxes. For num 15 with 20 default points, the Else branch took default
            ' indices 0 to 14 only. The chosen curve's 15 points are then replaced from heatData1
            ' to heatData15, and default points 15 to 19 go unused.
            Case 15
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If
            ' Sixteen boxes. With method 2, dropu is read from tempU at the end of this Case, and
            ' the final loop fills data5(0) to data5(15) from heatData1 to heatData16.
            Case 16
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Seventeen boxes. If CrackSpec has no selection, method is -1. The data columns are
            ' still filled here and retu is stored, but the final loop writes no curve, so
            ' heatData1 to heatData17 end up only in data2.
            Case 17
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If
            ' Eighteen boxes. airData18 goes to data1(17) and heatData18 to data2(17). In every
            ' Case the box number is one more than the index it fills.
            Case 18
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data1(17) = airdata18.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.data2(17) = heatData18.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If
            ' Nineteen boxes. For num 19 with 10 default points, indices 10 to 18 of every curve
            ' were padded with default index 9. Only the curve picked by method receives entered
            ' values at those indices.
            Case 19
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data1(17) = airdata18.Text
                CracSpeciModule.data1(18) = airdata19.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.data2(17) = heatData18.Text
                CracSpeciModule.data2(18) = heatData19.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Twenty boxes. A DataNum text of "20.5" also reaches this Case, because CInt rounds
            ' 20.5 to the even value 20 rather than up to 21.
            Case 20
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data1(17) = airdata18.Text
                CracSpeciModule.data1(18) = airdata19.Text
                CracSpeciModule.data1(19) = airData20.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.data2(17) = heatData18.Text
                CracSpeciModule.data2(18) = heatData19.Text
                CracSpeciModule.data2(19) = heatData20.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Twenty-one boxes. heatData21 fills data2(20), which with method 0 becomes data4(20),
            ' the last point of the heat curve at this count.
            Case 21
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data1(17) = airdata18.Text
                CracSpeciModule.data1(18) = airdata19.Text
                CracSpeciModule.data1(19) = airData20.Text
                CracSpeciModule.data1(20) = airdata21.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.data2(17) = heatData18.Text
                CracSpeciModule.data2(18) = heatData19.Text
                CracSpeciModule.data2(19) = heatData20.Text
                CracSpeciModule.data2(20) = heatData21.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If
            ' Twenty-two boxes. As in every Case, retu is replaced on each call, so a retU with no
            ' selection stores -1 even when every data box holds a valid entry.
            Case 22
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data1(17) = airdata18.Text
                CracSpeciModule.data1(18) = airdata19.Text
                CracSpeciModule.data1(19) = airData20.Text
                CracSpeciModule.data1(20) = airdata21.Text
                CracSpeciModule.data1(21) = airdata22.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.data2(17) = heatData18.Text
                CracSpeciModule.data2(18) = heatData19.Text
                CracSpeciModule.data2(19) = heatData20.Text
                CracSpeciModule.data2(20) = heatData21.Text
                CracSpeciModule.data2(21) = heatData22.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

            ' Twenty-three boxes. The arrays hold 24 slots here, and data1(23) and data2(23) are
            ' never written because this Case stops at index 22.
            Case 23
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data1(17) = airdata18.Text
                CracSpeciModule.data1(18) = airdata19.Text
                CracSpeciModule.data1(19) = airData20.Text
                CracSpeciModule.data1(20) = airdata21.Text
                CracSpeciModule.data1(21) = airdata22.Text
                CracSpeciModule.data1(22) = airData23.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.data2(17) = heatData18.Text
                CracSpeciModule.data2(18) = heatData19.Text
                CracSpeciModule.data2(19) = heatData20.Text
                CracSpeciModule.data2(20) = heatData21.Text
                CracSpeciModule.data2(21) = heatData22.Text
                CracSpeciModule.data2(22) = heatData23.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If
            ' Twenty-four boxes. For method 1 with 30 default points, data3 gets heatData1 to
            ' heatData24, while data4 and data5 hold default indices 0 to 23, and default points
            ' 24 to 29 go unused.
            Case 24
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data1(17) = airdata18.Text
                CracSpeciModule.data1(18) = airdata19.Text
                CracSpeciModule.data1(19) = airData20.Text
                CracSpeciModule.data1(20) = airdata21.Text
                CracSpeciModule.data1(21) = airdata22.Text
                CracSpeciModule.data1(22) = airData23.Text
                CracSpeciModule.data1(23) = airData24.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.data2(17) = heatData18.Text
                CracSpeciModule.data2(18) = heatData19.Text
                CracSpeciModule.data2(19) = heatData20.Text
                CracSpeciModule.data2(20) = heatData21.Text
                CracSpeciModule.data2(21) = heatData22.Text
                CracSpeciModule.data2(22) = heatData23.Text
                CracSpeciModule.data2(23) = heatData24.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If
            ' 25 is the largest count with matching text boxes. A count of 26 or more reaches no
            ' Case.
            Case 25
                CracSpeciModule.data1(0) = airData1.Text
                CracSpeciModule.data1(1) = airData2.Text
                CracSpeciModule.data1(2) = airData3.Text
                CracSpeciModule.data1(3) = airData4.Text
                CracSpeciModule.data1(4) = airData5.Text
                CracSpeciModule.data1(5) = airData6.Text
                CracSpeciModule.data1(6) = airData7.Text
                CracSpeciModule.data1(7) = airData8.Text
                CracSpeciModule.data1(8) = airData9.Text
                CracSpeciModule.data1(9) = airData10.Text
                CracSpeciModule.data1(10) = airData11.Text
                CracSpeciModule.data1(11) = airData12.Text
                CracSpeciModule.data1(12) = airData13.Text
                CracSpeciModule.data1(13) = airdata14.Text
                CracSpeciModule.data1(14) = airdata15.Text
                CracSpeciModule.data1(15) = airdata16.Text
                CracSpeciModule.data1(16) = airdata17.Text
                CracSpeciModule.data1(17) = airdata18.Text
                CracSpeciModule.data1(18) = airdata19.Text
                CracSpeciModule.data1(19) = airData20.Text
                CracSpeciModule.data1(20) = airdata21.Text
                CracSpeciModule.data1(21) = airdata22.Text
                CracSpeciModule.data1(22) = airData23.Text
                CracSpeciModule.data1(23) = airData24.Text
                CracSpeciModule.data1(24) = airData25.Text
                CracSpeciModule.data2(0) = heatData1.Text
                CracSpeciModule.data2(1) = heatData2.Text
                CracSpeciModule.data2(2) = heatData3.Text
                CracSpeciModule.data2(3) = heatData4.Text
                CracSpeciModule.data2(4) = heatData5.Text
                CracSpeciModule.data2(5) = heatData6.Text
                CracSpeciModule.data2(6) = heatData7.Text
                CracSpeciModule.data2(7) = heatData8.Text
                CracSpeciModule.data2(8) = heatData9.Text
                CracSpeciModule.data2(9) = heatData10.Text
                CracSpeciModule.data2(10) = heatData11.Text
                CracSpeciModule.data2(11) = heatData12.Text
                CracSpeciModule.data2(12) = heatData13.Text
                CracSpeciModule.data2(13) = heatData14.Text
                CracSpeciModule.data2(14) = heatData15.Text
                CracSpeciModule.data2(15) = heatData16.Text
                CracSpeciModule.data2(16) = heatData17.Text
                CracSpeciModule.data2(17) = heatData18.Text
                CracSpeciModule.data2(18) = heatData19.Text
                CracSpeciModule.data2(19) = heatData20.Text
                CracSpeciModule.data2(20) = heatData21.Text
                CracSpeciModule.data2(21) = heatData22.Text
                CracSpeciModule.data2(22) = heatData23.Text
                CracSpeciModule.data2(23) = heatData24.Text
                CracSpeciModule.data2(24) = heatData25.Text
                CracSpeciModule.retu = retU.SelectedIndex
                If CracSpeciModule.method = 0 Then
                    CracSpeciModule.heatu = heatU.SelectedIndex
                End If
                If CracSpeciModule.method = 1 Then
                    CracSpeciModule.tempu = tempU.SelectedIndex
                End If
                If CracSpeciModule.method = 2 Then
                    CracSpeciModule.dropu = tempU.SelectedIndex
                End If

        End Select
        ' This pass must run after the default fill above. It overwrites only the curve chosen by
        ' method with the entered second column, so the other two curves keep the default points.
        ' Method 0 writes data4, 1 writes data3 and 2 writes data5. For example, num 6 with method
        ' 1 puts heatData1 to heatData6 into data3(0) to data3(5), while data4 and data5 stay at
        ' the defaults. When method is none of 0, 1 or 2 (for example -1 when CrackSpec has no
        ' selection), all three curves stay at the defaults. For a count outside 4 to 25, data2
        ' was never filled, so this loop copies its ReDim default entries over the chosen curve.
        For i = 0 To CracSpeciModule.num - 1
            ' method is tested on every pass, but nothing in the loop changes it. Across all
            ' passes, at most one of these three tests matches, and the same curve is written at
            ' each index.
            If CracSpeciModule.method = 0 Then
                ' Each index i of data4 below num takes data2(i). For counts 4 to 25, the Select
                ' Case filled every data2 index this loop visits, so data4 matches the heatData
                ' boxes one for one.
                CracSpeciModule.data4(i) = CracSpeciModule.data2(i)
            End If
            If CracSpeciModule.method = 1 Then
                ' For num 9 with method 1, data3(8) takes data2(8), the entry from heatData9, and
                ' data3(9), outside the loop, keeps its default value.
                CracSpeciModule.data3(i) = CracSpeciModule.data2(i)
            End If
            If CracSpeciModule.method = 2 Then
                ' Drop values reach data5 through the same heatData boxes that the other two
                ' methods use. Apart from method, nothing in the entered data records which curve
                ' the column was meant for.
                CracSpeciModule.data5(i) = CracSpeciModule.data2(i)
            End If
        Next
        ' No path returns False, so a caller testing the result always sees True.
        Return True
    End Function
End Class
