' Gathers the return temperature readings typed on the form, converts each one through
' returntokelvinAbsolute using the unit chosen in retU, and checks them against the thermostat
' setting before the data is accepted. The handler reads the count from DataNum and fills an array
' of that size from the boxes airData1 onward. It sorts the array so the smallest reading comes
' first and compares that reading with the converted thermostat value. If no reading lies below
' the setting, it calls UpdateSupCool and then sets DialogResult to OK; otherwise it shows a
' message and assigns nothing.
Imports Welvoro.RSFLib
Partial Public Class PerformanceDataForm

    Inherits Form



    ''' <summary>
    ''' Runs when aaplyBttn is clicked. The readings live only in the local array, and UpdateSupCool
    ''' takes no arguments, so this handler stores none of them itself. If DataNum holds text that
    ''' is not a number, CDbl throws before any box is read.
    ''' </summary>
    Private Sub aaplyBttn_Click(sender As Object, e As EventArgs) Handles aaplyBttn.Click
        ' Holds one converted reading per box, in box order until the sort below. In every branch
        ' its length equals the count taken from DataNum.
        Dim tempretArr() As Double
        ' The count goes through CDbl and then CInt, using the current culture's number format. A
        ' fractional count is rounded to the nearest whole number, with ties going to the even
        ' one: 16.5 becomes 16 and 17.5 becomes 18. Counts from 4 to 17 are written out; the
        ' larger ones the form allows are read in a loop.
        Select Case CInt(CDbl(DataNum.Text))
            ' Each written-out case sizes the array to its count and fills index j-1 from box
            ' airDataj, so a count of 4 reads airData1 to airData4 into indexes 0 to 3. Adding a
            ' box beyond these needs no new case, because the Case Else loop reaches it by name.
            Case 4
                ' ReDim takes the upper bound, not the length, so 3 here gives the four elements 0
                ' to 3.
                ReDim tempretArr(3)
                ' Every reading shares the single unit picked in retU. Only the thermostat value
                ' further down has a unit list of its own.
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
            Case 5
                ReDim tempretArr(4)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
            Case 6
                ReDim tempretArr(5)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
            Case 7
                ReDim tempretArr(6)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
            Case 8
                ReDim tempretArr(7)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
            Case 9
                ReDim tempretArr(8)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
            Case 10
                ReDim tempretArr(9)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
                tempretArr(9) = returntokelvinAbsolute(airData10.Text, retU.SelectedIndex)
            Case 11
                ReDim tempretArr(10)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
                tempretArr(9) = returntokelvinAbsolute(airData10.Text, retU.SelectedIndex)
                tempretArr(10) = returntokelvinAbsolute(airData11.Text, retU.SelectedIndex)
            Case 12
                ReDim tempretArr(11)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
                tempretArr(9) = returntokelvinAbsolute(airData10.Text, retU.SelectedIndex)
                tempretArr(10) = returntokelvinAbsolute(airData11.Text, retU.SelectedIndex)
                tempretArr(11) = returntokelvinAbsolute(airData12.Text, retU.SelectedIndex)
            Case 13
                ReDim tempretArr(12)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
                tempretArr(9) = returntokelvinAbsolute(airData10.Text, retU.SelectedIndex)
                tempretArr(10) = returntokelvinAbsolute(airData11.Text, retU.SelectedIndex)
                tempretArr(11) = returntokelvinAbsolute(airData12.Text, retU.SelectedIndex)
                ' Visual Basic identifiers ignore case, so airdata13 is the same identifier as
                ' airData13 would be.
                tempretArr(12) = returntokelvinAbsolute(airdata13.Text, retU.SelectedIndex)
            Case 14
                ReDim tempretArr(13)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
                tempretArr(9) = returntokelvinAbsolute(airData10.Text, retU.SelectedIndex)
                tempretArr(10) = returntokelvinAbsolute(airData11.Text, retU.SelectedIndex)
                tempretArr(11) = returntokelvinAbsolute(airData12.Text, retU.SelectedIndex)
                tempretArr(12) = returntokelvinAbsolute(airdata13.Text, retU.SelectedIndex)
                tempretArr(13) = returntokelvinAbsolute(airData14.Text, retU.SelectedIndex)
            Case 15
                ReDim tempretArr(14)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
                tempretArr(9) = returntokelvinAbsolute(airData10.Text, retU.SelectedIndex)
                tempretArr(10) = returntokelvinAbsolute(airData11.Text, retU.SelectedIndex)
                tempretArr(11) = returntokelvinAbsolute(airData12.Text, retU.SelectedIndex)
                tempretArr(12) = returntokelvinAbsolute(airdata13.Text, retU.SelectedIndex)
                tempretArr(13) = returntokelvinAbsolute(airData14.Text, retU.SelectedIndex)
                tempretArr(14) = returntokelvinAbsolute(airData15.Text, retU.SelectedIndex)
            Case 16
                ReDim tempretArr(15)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
                tempretArr(9) = returntokelvinAbsolute(airData10.Text, retU.SelectedIndex)
                tempretArr(10) = returntokelvinAbsolute(airData11.Text, retU.SelectedIndex)
                tempretArr(11) = returntokelvinAbsolute(airData12.Text, retU.SelectedIndex)
                tempretArr(12) = returntokelvinAbsolute(airdata13.Text, retU.SelectedIndex)
                tempretArr(13) = returntokelvinAbsolute(airData14.Text, retU.SelectedIndex)
                tempretArr(14) = returntokelvinAbsolute(airData15.Text, retU.SelectedIndex)
                tempretArr(15) = returntokelvinAbsolute(airData16.Text, retU.SelectedIndex)
            Case 17
                ReDim tempretArr(16)
                tempretArr(0) = returntokelvinAbsolute(airData1.Text, retU.SelectedIndex)
                tempretArr(1) = returntokelvinAbsolute(airData2.Text, retU.SelectedIndex)
                tempretArr(2) = returntokelvinAbsolute(airData3.Text, retU.SelectedIndex)
                tempretArr(3) = returntokelvinAbsolute(airData4.Text, retU.SelectedIndex)
                tempretArr(4) = returntokelvinAbsolute(airData5.Text, retU.SelectedIndex)
                tempretArr(5) = returntokelvinAbsolute(airData6.Text, retU.SelectedIndex)
                tempretArr(6) = returntokelvinAbsolute(airData7.Text, retU.SelectedIndex)
                tempretArr(7) = returntokelvinAbsolute(airData8.Text, retU.SelectedIndex)
                tempretArr(8) = returntokelvinAbsolute(airData9.Text, retU.SelectedIndex)
                tempretArr(9) = returntokelvinAbsolute(airData10.Text, retU.SelectedIndex)
                tempretArr(10) = returntokelvinAbsolute(airData11.Text, retU.SelectedIndex)
                tempretArr(11) = returntokelvinAbsolute(airData12.Text, retU.SelectedIndex)
                tempretArr(12) = returntokelvinAbsolute(airdata13.Text, retU.SelectedIndex)
                tempretArr(13) = returntokelvinAbsolute(airData14.Text, retU.SelectedIndex)
                tempretArr(14) = returntokelvinAbsolute(airData15.Text, retU.SelectedIndex)
                tempretArr(15) = returntokelvinAbsolute(airData16.Text, retU.SelectedIndex)
                ' airData17 is read only at the largest count written out, 17.
                tempretArr(16) = returntokelvinAbsolute(airData17.Text, retU.SelectedIndex)
            ' Reached by every count outside 4 to 17, including 1 to 3 and anything above 17, so
            ' those counts rely on the loop below rather than on written-out lines.
            Case Else
                ' The form takes up to 21 readings, as the built-in cooler curves have; the boxes
                ' past 17 are read by name.
                ReDim tempretArr(CInt(CDbl(DataNum.Text)) - 1)
                ' Worked example: a count of 19 gives ReDim an upper bound of 18, so the array has
                ' 19 elements and i runs from 0 to 18, reading airData1 to airData19.
                For i As Integer = 0 To tempretArr.Length - 1
                    ' Passing True makes Find search nested containers as well, so a box placed
                    ' inside a panel or group is still found. The (0) takes the first match, so a
                    ' control named airData1 up to airDataN must exist for every index the count
                    ' asks for. The name is built by string concatenation, so i = 17 looks up
                    ' airData18.
                    tempretArr(i) = returntokelvinAbsolute(Me.Controls.Find("airData" & (i + 1), True)(0).Text, retU.SelectedIndex)
                Next
        End Select
        ' Sorts ascending in place, so after this line the original box order is lost.
        ' tempretArr(0) is then the smallest converted reading, and it is the only element the
        ' check below reads, which needs at least one reading in the array.
        Array.Sort(tempretArr)
        ' Both sides pass through returntokelvinAbsolute, each with its own unit selection, so the
        ' setting and the readings are compared on the same scale even when the two unit lists
        ' differ. The test is strict: if the readings convert to 295, 298 and 300, a setting of
        ' 296 is rejected, while a setting of exactly 295 passes.
        If returntokelvinAbsolute(editthermotemp.Text, editthermotempUnit.SelectedIndex) > tempretArr(0) Then
            ' On this branch UpdateSupCool is not called and DialogResult is not assigned, so the
            ' click changes nothing beyond showing the message. Information style gives the box
            ' its information icon, and CoolSim is the caption.
            MsgBox("The minimum value of Return Temperature data should not be specified below Thermostat setting.", MsgBoxStyle.Information, "CoolSim")
        Else
            ' Runs before DialogResult is set, so by the time a caller sees OK the update has
            ' already happened. If UpdateSupCool throws, OK is never set.
            UpdateSupCool()
            ' On a form shown with ShowDialog, assigning DialogResult ends the modal loop and
            ' returns OK to the caller.
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
