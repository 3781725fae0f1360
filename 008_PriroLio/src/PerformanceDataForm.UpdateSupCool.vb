Imports GraphicsSurface

Partial Public Class PerformanceDataForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Copies the form into SupCoolSpeciModule in a fixed order. Scalar settings come first, then
    ''' the row arrays are resized to the entered count, then earlier column values are carried
    ''' over, and last the airflow and heat columns and their units are read from the text boxes.
    ''' </summary>
    Function UpdateSupCool()
        ' CDbl throws on empty or non-numeric text and parses with the current culture's decimal
        ' separator. The module fields are written one at a time, so a failure partway leaves the
        ' fields already assigned with their new values and the arrays untouched.
        SupCoolSpeciModule.supflowRate = CDbl(AirflowInput.Text)
        ' Stored as the combo box's raw SelectedIndex, which is -1 when no item is chosen. No
        ' range check is done, so -1 can reach the module.
        SupCoolSpeciModule.supflowRateUnit = AirFlowUnit.SelectedIndex
        ' supmethod is read in every case below to choose which unit box is stored, so it must be
        ' set before the Select Case.
        SupCoolSpeciModule.supmethod = SupCoolSpec.SelectedIndex
        ' CInt rounds the parsed value to the nearest integer, with halves going to the even
        ' neighbour: "6.5" gives 6 and "7.5" gives 8. The result sizes every array below and picks
        ' the Select Case branch.
        SupCoolSpeciModule.supdatanum = CInt(CDbl(DataNum.Text))
        ' This is parsed after supdatanum has already been overwritten. Bad thermostat text
        ' therefore leaves supdatanum holding the new count while the row arrays still have the
        ' length set by the previous call. Example: an old count of 8 and a new count of 5 leave
        ' supdatanum at 5 with arrays of 9 slots.
        SupCoolSpeciModule.suptstat = CDbl(editthermotemp.Text)
        SupCoolSpeciModule.suptstatu = editthermotempUnit.SelectedIndex

        ' ReDim without Preserve discards the old contents, so these must run after supdatanum is
        ' set and before the carry-over loops refill them. ReDim arr(n) gives n + 1 slots, indices
        ' 0 to n. The loops and cases below fill only 0 to n - 1, so slot n keeps its default
        ' value.
        ReDim SupCoolSpeciModule.supdata1(SupCoolSpeciModule.supdatanum)
        ' Example: a count of 6 makes each of these arrays 7 long, indices 0 to 6. The Case 6
        ' branch fills indices 0 to 5 of supdata1 and supdata2.
        ReDim SupCoolSpeciModule.supdata2(SupCoolSpeciModule.supdatanum)
        ' supdata3 to supdata5 are sized the same as supdata1 and supdata2. One row index
        ' therefore addresses all five columns.
        ReDim SupCoolSpeciModule.supdata3(SupCoolSpeciModule.supdatanum)
        ' The carry-over loops below write this array at the same index as supdata3 and supdata5
        ' on each pass. Sizing the three arrays alike keeps those writes in bounds together.
        ReDim SupCoolSpeciModule.supdata4(SupCoolSpeciModule.supdatanum)
        ' Last of the five data columns. It is emptied here along with the others even when the
        ' count is unchanged, and is then refilled only from SupCoolUpdateModule.
        ReDim SupCoolSpeciModule.supdata5(SupCoolSpeciModule.supdatanum)
        ' These four arrays are resized and cleared here but not refilled in this method, so every
        ' element holds its type's default afterwards.
        ReDim SupCoolSpeciModule.supatu(SupCoolSpeciModule.supdatanum)
        ' Because there is no Preserve, units stored here by an earlier call are lost on every
        ' call, even when the entered count equals the old one.
        ReDim SupCoolSpeciModule.suphru(SupCoolSpeciModule.supdatanum)
        ' Sized by the same count as the data columns, so its indices line up with the rows of
        ' supdata1 to supdata5.
        ReDim SupCoolSpeciModule.supstu(SupCoolSpeciModule.supdatanum)
        ' Last of the per-row unit arrays. Like the three before it, its length after this call is
        ' supdatanum + 1.
        ReDim SupCoolSpeciModule.suptdu(SupCoolSpeciModule.supdatanum)

        ' Only supdata3, supdata4 and supdata5 carry over by row index from SupCoolUpdateModule,
        ' whose supnum is the previous row count. supdata1 and supdata2 are refilled from the text
        ' boxes below instead.
        If SupCoolSpeciModule.supdatanum > SupCoolUpdateModule.supnum Then

            ' In this branch supdatanum is larger than supnum, so every index from 0 to supnum - 1
            ' fits in the new arrays. The SupCoolUpdateModule arrays must hold at least supnum
            ' entries. With supnum at 0 the range is 0 To -1 and the loop body never runs.
            For i As Integer = 0 To SupCoolUpdateModule.supnum - 1
                ' The three columns are copied in the same pass and from the same index, so each
                ' row keeps its supdata3, supdata4 and supdata5 values together.
                SupCoolSpeciModule.supdata3(i) = SupCoolUpdateModule.supdata3(i)
                ' Reads the previous row i from SupCoolUpdateModule. SupCoolSpeciModule's own old
                ' values were wiped by the ReDim above and cannot be the source.
                SupCoolSpeciModule.supdata4(i) = SupCoolUpdateModule.supdata4(i)
                ' After this loop, indices 0 to supnum - 1 hold old rows unchanged. The next loop
                ' fills the indices from supnum upward.
                SupCoolSpeciModule.supdata5(i) = SupCoolUpdateModule.supdata5(i)
            Next

            ' When the count grows, each new row repeats the previous last row. For example, an
            ' old count of 4 and a new count of 6 copy rows 0 to 3, and then rows 4 and 5 both
            ' take row 3's values.
            For i As Integer = SupCoolUpdateModule.supnum To SupCoolSpeciModule.supdatanum - 1
                ' This reads index supnum - 1, so the previous count must be at least 1 whenever
                ' the new count is larger. With supnum at 0 the index is -1 and the assignment
                ' throws.
                SupCoolSpeciModule.supdata3(i) = SupCoolUpdateModule.supdata3(SupCoolUpdateModule.supnum - 1)
                ' Uses the same source index as the line above. All three columns of a new row
                ' therefore come from one old row.
                SupCoolSpeciModule.supdata4(i) = SupCoolUpdateModule.supdata4(SupCoolUpdateModule.supnum - 1)
                ' After both loops, indices 0 to supdatanum - 1 of supdata3 to supdata5 are
                ' filled, and index supdatanum keeps its default.
                SupCoolSpeciModule.supdata5(i) = SupCoolUpdateModule.supdata5(SupCoolUpdateModule.supnum - 1)

            Next
        Else
            ' When the count shrinks or stays the same, only the first supdatanum rows are kept
            ' and the rest are dropped. For example, an old count of 8 and a new count of 5 keep
            ' rows 0 to 4.
            For i As Integer = 0 To SupCoolSpeciModule.supdatanum - 1
                ' Here supdatanum is at most supnum, so reading indices 0 to supdatanum - 1 from
                ' SupCoolUpdateModule stays within its first supnum rows. Example: equal counts of
                ' 5 copy rows 0 to 4 unchanged. A count of 0 copies nothing.
                SupCoolSpeciModule.supdata3(i) = SupCoolUpdateModule.supdata3(i)
                ' Copied at the same index as supdata3, so the kept rows stay aligned across
                ' columns.
                SupCoolSpeciModule.supdata4(i) = SupCoolUpdateModule.supdata4(i)
                ' Rows past supdatanum in SupCoolUpdateModule are not read here and are not stored
                ' in SupCoolSpeciModule.
                SupCoolSpeciModule.supdata5(i) = SupCoolUpdateModule.supdata5(i)
            Next


        End If
        ' Counts 4 to 16 are written out; the larger ones the form allows are read in a loop.
        Select Case SupCoolSpeciModule.supdatanum
            ' Any count not listed, including 0 to 3 as well as values above 16, falls to Case
            ' Else.
            Case 4
                ' Each case maps airDataN to supdata1(N - 1) and heatDataN to supdata2(N - 1) for
                ' N from 1 to the count, so case n fills indices 0 to n - 1.
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                ' Box N goes to index N - 1, so airData2 lands in index 1.
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                ' The boxes are read whether or not DataNum_ValueChanged made them visible. Only
                ' the count decides which boxes are stored.
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                ' airData4 is the last airflow box read for a count of 4. Its value goes to index
                ' 3, and index 4 stays at its default.
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                ' The second column is filled with the same index pattern as the first. heatData1
                ' and airData1 therefore describe the same row, index 0.
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                ' heatData2 pairs with airData2 at index 1.
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                ' heatData3 pairs with airData3 at index 2.
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                ' Index 3 is the last one written in supdata2 for this count, matching supdata1.
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                ' retU is saved for every supported count, whatever the method.
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                ' The method index picks which unit field is stored: 0 stores heatU in supheatu, 1
                ' stores tempU in suptempu, and 2 stores tempU in supdropu. Any other index stores
                ' none of them, and unit fields set by earlier calls keep their values.
                If SupCoolSpeciModule.supmethod = 0 Then
                    ' A raw SelectedIndex, so -1 is stored when heatU has no selection.
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                ' These are three separate If blocks rather than ElseIf. supmethod holds a single
                ' value, so at most one of them assigns.
                If SupCoolSpeciModule.supmethod = 1 Then
                    ' tempU is read only when supmethod is 1 or 2. With method 0 its selection is
                    ' ignored.
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                ' Method 2 reads the same tempU box as method 1 but writes supdropu, so the two
                ' methods keep their temperature units in separate fields.
                If SupCoolSpeciModule.supmethod = 2 Then
                    ' supdropu receives a tempU index, not a heatU index.
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' Each case from here on repeats the previous case's assignments and adds one more
            ' row. A change to the mapping or the unit logic has to be made in every case and in
            ' Case Else.
            Case 5
                ' Same first four rows as Case 4; the fifth row is the addition.
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                ' airData5 fills index 4, the highest index written for a count of 5. The array's
                ' slot 5 stays default.
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                ' heatData5 pairs with airData5 at index 4.
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                ' Written after both columns, the same as in Case 4.
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 6 writes indices 0 to 5 of both columns. Slot 6 of the 7-slot arrays is
            ' left alone.
            Case 6
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                ' airData6 adds index 5.
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                ' heatData6 adds index 5 to match airData6.
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 7 fills indices 0 to 6.
            Case 7
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                ' airData7 at index 6 is the row added by this case.
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                ' heatData7 pairs with airData7 at index 6.
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 8 fills indices 0 to 7 of arrays 9 long.
            Case 8
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                ' airData8 fills index 7.
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                ' heatData8 pairs with airData8 at index 7.
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 9 fills indices 0 to 8.
            Case 9
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                ' airData9 fills index 8.
                SupCoolSpeciModule.supdata1(8) = airData9.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                ' heatData9 fills index 8 alongside airData9.
                SupCoolSpeciModule.supdata2(8) = heatData9.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 10 fills indices 0 to 9 of 11-slot arrays.
            Case 10
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                SupCoolSpeciModule.supdata1(8) = airData9.Text
                ' airData10 fills index 9.
                SupCoolSpeciModule.supdata1(9) = airData10.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                SupCoolSpeciModule.supdata2(8) = heatData9.Text
                ' heatData10 fills index 9.
                SupCoolSpeciModule.supdata2(9) = heatData10.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 11 fills indices 0 to 10.
            Case 11
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                SupCoolSpeciModule.supdata1(8) = airData9.Text
                SupCoolSpeciModule.supdata1(9) = airData10.Text
                ' airData11 fills index 10.
                SupCoolSpeciModule.supdata1(10) = airData11.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                SupCoolSpeciModule.supdata2(8) = heatData9.Text
                SupCoolSpeciModule.supdata2(9) = heatData10.Text
                ' heatData11 fills index 10.
                SupCoolSpeciModule.supdata2(10) = heatData11.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 12 fills indices 0 to 11.
            Case 12
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                SupCoolSpeciModule.supdata1(8) = airData9.Text
                SupCoolSpeciModule.supdata1(9) = airData10.Text
                SupCoolSpeciModule.supdata1(10) = airData11.Text
                ' airData12 fills index 11.
                SupCoolSpeciModule.supdata1(11) = airData12.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                SupCoolSpeciModule.supdata2(8) = heatData9.Text
                SupCoolSpeciModule.supdata2(9) = heatData10.Text
                SupCoolSpeciModule.supdata2(10) = heatData11.Text
                ' heatData12 fills index 11.
                SupCoolSpeciModule.supdata2(11) = heatData12.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 13 fills indices 0 to 12.
            Case 13
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                SupCoolSpeciModule.supdata1(8) = airData9.Text
                SupCoolSpeciModule.supdata1(9) = airData10.Text
                SupCoolSpeciModule.supdata1(10) = airData11.Text
                SupCoolSpeciModule.supdata1(11) = airData12.Text
                ' VB identifiers ignore case, so airdata13 names the same field as airData13
                ' would. Index 12 is the row added here.
                SupCoolSpeciModule.supdata1(12) = airdata13.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                SupCoolSpeciModule.supdata2(8) = heatData9.Text
                SupCoolSpeciModule.supdata2(9) = heatData10.Text
                SupCoolSpeciModule.supdata2(10) = heatData11.Text
                SupCoolSpeciModule.supdata2(11) = heatData12.Text
                ' heatData13 fills index 12.
                SupCoolSpeciModule.supdata2(12) = heatData13.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 14 fills indices 0 to 13.
            Case 14
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                SupCoolSpeciModule.supdata1(8) = airData9.Text
                SupCoolSpeciModule.supdata1(9) = airData10.Text
                SupCoolSpeciModule.supdata1(10) = airData11.Text
                SupCoolSpeciModule.supdata1(11) = airData12.Text
                ' Written with the same lowercase field name as in Case 13. It refers to the same
                ' control.
                SupCoolSpeciModule.supdata1(12) = airdata13.Text
                ' airData14 fills index 13.
                SupCoolSpeciModule.supdata1(13) = airData14.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                SupCoolSpeciModule.supdata2(8) = heatData9.Text
                SupCoolSpeciModule.supdata2(9) = heatData10.Text
                SupCoolSpeciModule.supdata2(10) = heatData11.Text
                SupCoolSpeciModule.supdata2(11) = heatData12.Text
                SupCoolSpeciModule.supdata2(12) = heatData13.Text
                ' heatData14 fills index 13.
                SupCoolSpeciModule.supdata2(13) = heatData14.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' A count of 15 fills indices 0 to 14.
            Case 15
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                SupCoolSpeciModule.supdata1(8) = airData9.Text
                SupCoolSpeciModule.supdata1(9) = airData10.Text
                SupCoolSpeciModule.supdata1(10) = airData11.Text
                SupCoolSpeciModule.supdata1(11) = airData12.Text
                SupCoolSpeciModule.supdata1(12) = airdata13.Text
                SupCoolSpeciModule.supdata1(13) = airData14.Text
                ' airData15 fills index 14.
                SupCoolSpeciModule.supdata1(14) = airData15.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                SupCoolSpeciModule.supdata2(8) = heatData9.Text
                SupCoolSpeciModule.supdata2(9) = heatData10.Text
                SupCoolSpeciModule.supdata2(10) = heatData11.Text
                SupCoolSpeciModule.supdata2(11) = heatData12.Text
                SupCoolSpeciModule.supdata2(12) = heatData13.Text
                SupCoolSpeciModule.supdata2(13) = heatData14.Text
                ' heatData15 fills index 14.
                SupCoolSpeciModule.supdata2(14) = heatData15.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' 16 is the largest count with input boxes. A larger count still sizes the arrays and
            ' carries rows over, but fills no airflow or heat values.
            Case 16
                ' Case 16 is the longest written-out branch, filling indices 0 to 15 of 17-slot
                ' arrays.
                SupCoolSpeciModule.supdata1(0) = airData1.Text
                SupCoolSpeciModule.supdata1(1) = airData2.Text
                SupCoolSpeciModule.supdata1(2) = airData3.Text
                SupCoolSpeciModule.supdata1(3) = airData4.Text
                SupCoolSpeciModule.supdata1(4) = airData5.Text
                SupCoolSpeciModule.supdata1(5) = airData6.Text
                SupCoolSpeciModule.supdata1(6) = airData7.Text
                SupCoolSpeciModule.supdata1(7) = airData8.Text
                SupCoolSpeciModule.supdata1(8) = airData9.Text
                SupCoolSpeciModule.supdata1(9) = airData10.Text
                SupCoolSpeciModule.supdata1(10) = airData11.Text
                SupCoolSpeciModule.supdata1(11) = airData12.Text
                SupCoolSpeciModule.supdata1(12) = airdata13.Text
                SupCoolSpeciModule.supdata1(13) = airData14.Text
                SupCoolSpeciModule.supdata1(14) = airData15.Text
                ' airData16 fills index 15.
                SupCoolSpeciModule.supdata1(15) = airData16.Text
                SupCoolSpeciModule.supdata2(0) = heatData1.Text
                SupCoolSpeciModule.supdata2(1) = heatData2.Text
                SupCoolSpeciModule.supdata2(2) = heatData3.Text
                SupCoolSpeciModule.supdata2(3) = heatData4.Text
                SupCoolSpeciModule.supdata2(4) = heatData5.Text
                SupCoolSpeciModule.supdata2(5) = heatData6.Text
                SupCoolSpeciModule.supdata2(6) = heatData7.Text
                SupCoolSpeciModule.supdata2(7) = heatData8.Text
                SupCoolSpeciModule.supdata2(8) = heatData9.Text
                SupCoolSpeciModule.supdata2(9) = heatData10.Text
                SupCoolSpeciModule.supdata2(10) = heatData11.Text
                SupCoolSpeciModule.supdata2(11) = heatData12.Text
                SupCoolSpeciModule.supdata2(12) = heatData13.Text
                SupCoolSpeciModule.supdata2(13) = heatData14.Text
                SupCoolSpeciModule.supdata2(14) = heatData15.Text
                ' heatData16 fills index 15, the last row written in this case.
                SupCoolSpeciModule.supdata2(15) = heatData16.Text
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
            ' Reached by every count outside 4 to 16. For 0 the loop below does not run, yet retU
            ' and the method's unit are still stored. For 2 only boxes 1 and 2 are read.
            Case Else
                ' Counts past those written out, up to the form's 21, are read box by box.
                For i As Integer = 0 To SupCoolSpeciModule.supdatanum - 1
                    ' Find with True also searches nested containers such as panels. (0) takes the
                    ' first match. If no control has the built name, Find returns an empty array
                    ' and indexing it throws. Example: a count of 18 reads airData17 and airData18
                    ' into indices 16 and 17.
                    SupCoolSpeciModule.supdata1(i) = Me.Controls.Find("airData" & (i + 1), True)(0).Text
                    ' Built from the same i + 1 as the airflow box, so heatData and airData for
                    ' one row share an index.
                    SupCoolSpeciModule.supdata2(i) = Me.Controls.Find("heatData" & (i + 1), True)(0).Text
                Next
                ' Same unit storage as the written-out cases, so this path stores retU too.
                SupCoolSpeciModule.supretu = retU.SelectedIndex
                ' With method 0, heatU is stored here as in the named cases.
                If SupCoolSpeciModule.supmethod = 0 Then
                    SupCoolSpeciModule.supheatu = heatU.SelectedIndex
                End If
                ' With method 1, tempU goes to suptempu.
                If SupCoolSpeciModule.supmethod = 1 Then
                    SupCoolSpeciModule.suptempu = tempU.SelectedIndex
                End If
                ' With method 2, tempU goes to supdropu. Any other method stores no unit, the same
                ' as in the named cases.
                If SupCoolSpeciModule.supmethod = 2 Then
                    SupCoolSpeciModule.supdropu = tempU.SelectedIndex
                End If
        End Select
        ' Declared without a return type, so the result is an Object. It is always True when
        ' reached; bad input ends the call with an exception rather than a False result.
        Return True
    End Function

End Class
