#If pb Then
Imports Welvoro.CoolSim
#End If

Imports System.Math
Imports System.Windows.Forms
Imports Welvoro.CoolSimLegacy.Interfaces
Partial Public Class CRACPerformDataForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This handler validates and commits the dialog. Each return-air temperature in use is
    ''' converted to kelvin and the values are sorted. The lowest is compared with the thermostat
    ''' setting, and the unit's data is stored and the dialog closed with OK only when the
    ''' thermostat is not above it. All parsing happens before the store, so a field that fails to
    ''' parse ends the click with nothing stored.
    ''' </summary>
    Private Sub aaplyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aaplyBttn.Click

        ' This holds the converted return temperatures, one per data point in use. It is local and
        ' is not used past the thermostat check below, so the sorted order it ends in is not kept.
        Dim ar() As Double

        ' The text goes through CDbl before CInt so that decimal text such as "6.0" is accepted.
        ' CInt then rounds to the nearest whole number, with ties going to the even one: "6.4"
        ' selects 6, "4.5" selects 4 and "5.5" selects 6. Empty or non-numeric text makes CDbl
        ' throw before any temperature is read. Only counts from 4 through 25 have a branch that
        ' fills ar.
        Select Case CInt(CDbl(DataNum.Text))

            ' Every branch follows one pattern: case N sizes ar to N elements and reads fields 1
            ' through N into ar(0) through ar(N - 1), in field order. Fields past the Nth are
            ' never read, so whatever text they hold has no effect. Supporting another count means
            ' adding a whole branch that names its own field.
            Case 4
                ' ReDim takes the upper bound, not the length, so 4 - 1 gives indices 0 to 3,
                ' which is four elements. Every branch below keeps this N - 1 form.
                ReDim ar(4 - 1)
                ' All return temperatures share the one unit chosen in retU. The thermostat has
                ' its own unit list, and both are converted to kelvin so the later comparison
                ' holds whichever units the user picked. CType on text parses with the current
                ' culture, so the decimal separator the user must type follows the system locale.
                ' An empty field throws here.
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ' airData2 is parsed only after airData1 has converted, so fields fail in order.
                ' With four points and airData2 holding "abc", airData1 is converted, CType throws
                ' on airData2, and airData3 and airData4 are never looked at. The exception leaves
                ' the handler with nothing stored and the dialog still open.
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ' This is the last slot of the four-point branch. DataNum text from 3.5 through
                ' 4.5 inclusive lands here, since both ties round to the even 4, while "3.4"
                ' rounds to 3, for which the Select has no Case.
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
            ' Five is odd, so no tie rounds to it. DataNum text must lie strictly between 4.5 and
            ' 5.5, such as "4.6" or "5.49"; "4.5" goes to the four-point branch above and "5.5" to
            ' the six-point branch below.
            Case 5
                ' ReDim without Preserve creates a fresh array of zeros, here five Doubles at
                ' indices 0 to 4. Every slot must then be assigned. An unfilled slot keeps 0.0,
                ' sorts to ar(0) and becomes the value the thermostat is compared with, so any
                ' positive kelvin thermostat would fail the check.
                ReDim ar(5 - 1)
                ' retU.SelectedIndex is passed straight through as the unit argument, so the order
                ' of the entries in retU must match the index meanings returntokelvinAbsolute
                ' uses. Reordering the combo's items changes how every return temperature is
                ' converted.
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ' With five points, fields 1 to 5 form the set compared against the thermostat. If
                ' six fields had been filled and the count then lowered to 5, the sixth value
                ' drops out even when it is the lowest. For 297.0, 296.5, 298.0, 299.0, 297.5 and
                ' 294.0 K, the check uses 296.5 K, not 294.0 K.
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
            ' Six is even, so both neighbouring ties round to it. DataNum text from 5.5 through
            ' 6.5 inclusive, for example "5.5", "6" or "6.5", fills six slots.
            Case 6
                ' Upper bound 5 gives six elements, so ar(5) below is the last valid index for
                ' this branch. An assignment to ar(6) here would raise IndexOutOfRangeException.
                ReDim ar(6 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ' Every call in this branch passes the same retU.SelectedIndex, and nothing
                ' between the calls changes the combo. All six values therefore share one unit
                ' before they are sorted together.
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
            ' Seven is odd, so only text strictly between 6.5 and 7.5, such as "7" or "7.2",
            ' reaches this branch. "6.5" selects six points and "7.5" selects eight.
            Case 7
                ReDim ar(7 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ' Values are assigned in field order, but ar is sorted right after the Select, so
                ' where the coldest reading sits does not matter. If airData7 holds the lowest
                ' return temperature, it still ends in ar(0) and is the one checked.
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
            ' Eight is even, so text from 7.5 through 8.5 inclusive selects it. "7.5" and "8.5"
            ' both give eight points here, not seven or nine.
            Case 8
                ReDim ar(8 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ' The array index is always the field number minus one, airData8 into ar(7).
                ' Keeping this pairing makes ar's length equal the point count, so no slot is left
                ' at its zero default.
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
            ' Nine is odd, so text strictly between 8.5 and 9.5 selects it. "9.49" gives nine
            ' points, while "9.5" rounds to ten.
            Case 9
                ReDim ar(9 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ' With nine points and airData9 empty, fields 1 to 8 are converted and then
                ' discarded when CType throws here. The thermostat message is never shown, because
                ' the check is never reached.
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
            ' Ten is even, so text from 9.5 through 10.5 inclusive selects it. "9.5" reaches ten
            ' points rather than nine.
            Case 10
                ReDim ar(10 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ' airData10 is the first two-digit field and feeds ar(9). From here on, each
                ' longer branch repeats these ten assignments unchanged and adds its own lines
                ' after them.
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
            ' Eleven is odd, so text strictly between 10.5 and 11.5 selects it. "10.5" rounds down
            ' to ten and "11.5" up to twelve.
            Case 11
                ReDim ar(11 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ' ar(10) is the eleventh and last slot, matching upper bound 11 - 1 = 10.
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)

            ' Twelve is even, so text from 11.5 through 12.5 inclusive selects it. Twelve catches
            ' both "11.5" and "12.5".
            Case 12
                ReDim ar(12 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ' With twelve points, all twelve values go into the sort. If fields 1 to 11 give
                ' 297 K and airData12 gives 293 K, the thermostat is compared with 293 K, and a
                ' thermostat of 294 K is rejected.
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
            ' Thirteen is odd, so only text strictly between 12.5 and 13.5, such as "13" or
            ' "12.8", reaches this branch.
            Case 13
                ReDim ar(13 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ' ar(12) takes airData13, the last field spelled airData before the lower-case run
                ' begins in the fourteen-point branch.
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
            ' Fourteen is even, so text from 13.5 through 14.5 inclusive selects it. This is the
            ' shortest branch that reads airdata14.
            Case 14
                ReDim ar(14 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ' From field 14 on, the names mix airdata and airData casing as declared. VB
                ' identifiers are case-insensitive, so either spelling binds to the same control.
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
            ' Fifteen is odd, so text strictly between 14.5 and 15.5 selects it. "14.5" falls to
            ' fourteen points and "15.5" rises to sixteen.
            Case 15
                ' Upper bound 14 gives fifteen elements, indices 0 to 14, one per field from
                ' airData1 through airdata15.
                ReDim ar(15 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
            ' Sixteen is even, so text from 15.5 through 16.5 inclusive selects it.
            Case 16
                ReDim ar(16 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ' airdata16 fills ar(15), the last of sixteen slots. With sixteen points, all
                ' sixteen converted values go into the sort before the minimum is taken.
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
            ' Seventeen is odd, so only text strictly between 16.5 and 17.5 reaches this branch.
            Case 17
                ReDim ar(17 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
            ' Eighteen is even, so text from 17.5 through 18.5 inclusive selects it.
            Case 18
                ReDim ar(18 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
                ' ar(17) from airdata18 is the last slot here. With airdata18 empty, seventeen
                ' conversions run and the eighteenth throws before the sort.
                ar(17) = returntokelvinAbsolute(CType(airdata18.Text, Double), retU.SelectedIndex)
            ' Nineteen is odd, so text strictly between 18.5 and 19.5 selects it. "19.5" goes to
            ' twenty points.
            Case 19
                ReDim ar(19 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
                ar(17) = returntokelvinAbsolute(CType(airdata18.Text, Double), retU.SelectedIndex)
                ar(18) = returntokelvinAbsolute(CType(airdata19.Text, Double), retU.SelectedIndex)
            ' Twenty is even, so text from 19.5 through 20.5 inclusive selects it.
            Case 20
                ReDim ar(20 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
                ar(17) = returntokelvinAbsolute(CType(airdata18.Text, Double), retU.SelectedIndex)
                ar(18) = returntokelvinAbsolute(CType(airdata19.Text, Double), retU.SelectedIndex)
                ar(19) = returntokelvinAbsolute(CType(airData20.Text, Double), retU.SelectedIndex)
            ' Twenty-one is odd, so only text strictly between 20.5 and 21.5 reaches this branch.
            Case 21
                ReDim ar(21 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
                ar(17) = returntokelvinAbsolute(CType(airdata18.Text, Double), retU.SelectedIndex)
                ar(18) = returntokelvinAbsolute(CType(airdata19.Text, Double), retU.SelectedIndex)
                ar(19) = returntokelvinAbsolute(CType(airData20.Text, Double), retU.SelectedIndex)
                ar(20) = returntokelvinAbsolute(CType(airdata21.Text, Double), retU.SelectedIndex)
            ' Twenty-two is even, so text from 21.5 through 22.5 inclusive selects it.
            Case 22
                ReDim ar(22 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
                ar(17) = returntokelvinAbsolute(CType(airdata18.Text, Double), retU.SelectedIndex)
                ar(18) = returntokelvinAbsolute(CType(airdata19.Text, Double), retU.SelectedIndex)
                ar(19) = returntokelvinAbsolute(CType(airData20.Text, Double), retU.SelectedIndex)
                ar(20) = returntokelvinAbsolute(CType(airdata21.Text, Double), retU.SelectedIndex)
                ar(21) = returntokelvinAbsolute(CType(airdata22.Text, Double), retU.SelectedIndex)
            ' Twenty-three is odd, so text strictly between 22.5 and 23.5 selects it. "22.5"
            ' rounds to twenty-two and "23.5" to twenty-four.
            Case 23
                ReDim ar(23 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
                ar(17) = returntokelvinAbsolute(CType(airdata18.Text, Double), retU.SelectedIndex)
                ar(18) = returntokelvinAbsolute(CType(airdata19.Text, Double), retU.SelectedIndex)
                ar(19) = returntokelvinAbsolute(CType(airData20.Text, Double), retU.SelectedIndex)
                ar(20) = returntokelvinAbsolute(CType(airdata21.Text, Double), retU.SelectedIndex)
                ar(21) = returntokelvinAbsolute(CType(airdata22.Text, Double), retU.SelectedIndex)
                ' airData23 feeds ar(22), the last of twenty-three slots, again field number minus
                ' one.
                ar(22) = returntokelvinAbsolute(CType(airData23.Text, Double), retU.SelectedIndex)
            ' Twenty-four is even, so text from 23.5 through 24.5 inclusive selects it.
            Case 24
                ReDim ar(24 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
                ar(17) = returntokelvinAbsolute(CType(airdata18.Text, Double), retU.SelectedIndex)
                ar(18) = returntokelvinAbsolute(CType(airdata19.Text, Double), retU.SelectedIndex)
                ar(19) = returntokelvinAbsolute(CType(airData20.Text, Double), retU.SelectedIndex)
                ar(20) = returntokelvinAbsolute(CType(airdata21.Text, Double), retU.SelectedIndex)
                ar(21) = returntokelvinAbsolute(CType(airdata22.Text, Double), retU.SelectedIndex)
                ar(22) = returntokelvinAbsolute(CType(airData23.Text, Double), retU.SelectedIndex)
                ar(23) = returntokelvinAbsolute(CType(airData24.Text, Double), retU.SelectedIndex)
            ' Twenty-five is the highest count with a branch. It is odd, so only text strictly
            ' between 24.5 and 25.5 reaches it. "24.5" rounds to 24, and "25.5" rounds to 26, for
            ' which the Select has no Case.
            Case 25
                ' Upper bound 24 gives twenty-five elements. This is the largest array the handler
                ' builds.
                ReDim ar(25 - 1)
                ar(0) = returntokelvinAbsolute(CType(airData1.Text, Double), retU.SelectedIndex)
                ar(1) = returntokelvinAbsolute(CType(airData2.Text, Double), retU.SelectedIndex)
                ar(2) = returntokelvinAbsolute(CType(airData3.Text, Double), retU.SelectedIndex)
                ar(3) = returntokelvinAbsolute(CType(airData4.Text, Double), retU.SelectedIndex)
                ar(4) = returntokelvinAbsolute(CType(airData5.Text, Double), retU.SelectedIndex)
                ar(5) = returntokelvinAbsolute(CType(airData6.Text, Double), retU.SelectedIndex)
                ar(6) = returntokelvinAbsolute(CType(airData7.Text, Double), retU.SelectedIndex)
                ar(7) = returntokelvinAbsolute(CType(airData8.Text, Double), retU.SelectedIndex)
                ar(8) = returntokelvinAbsolute(CType(airData9.Text, Double), retU.SelectedIndex)
                ar(9) = returntokelvinAbsolute(CType(airData10.Text, Double), retU.SelectedIndex)
                ar(10) = returntokelvinAbsolute(CType(airData11.Text, Double), retU.SelectedIndex)
                ar(11) = returntokelvinAbsolute(CType(airData12.Text, Double), retU.SelectedIndex)
                ar(12) = returntokelvinAbsolute(CType(airData13.Text, Double), retU.SelectedIndex)
                ar(13) = returntokelvinAbsolute(CType(airdata14.Text, Double), retU.SelectedIndex)
                ar(14) = returntokelvinAbsolute(CType(airdata15.Text, Double), retU.SelectedIndex)
                ar(15) = returntokelvinAbsolute(CType(airdata16.Text, Double), retU.SelectedIndex)
                ar(16) = returntokelvinAbsolute(CType(airdata17.Text, Double), retU.SelectedIndex)
                ar(17) = returntokelvinAbsolute(CType(airdata18.Text, Double), retU.SelectedIndex)
                ar(18) = returntokelvinAbsolute(CType(airdata19.Text, Double), retU.SelectedIndex)
                ar(19) = returntokelvinAbsolute(CType(airData20.Text, Double), retU.SelectedIndex)
                ar(20) = returntokelvinAbsolute(CType(airdata21.Text, Double), retU.SelectedIndex)
                ar(21) = returntokelvinAbsolute(CType(airdata22.Text, Double), retU.SelectedIndex)
                ar(22) = returntokelvinAbsolute(CType(airData23.Text, Double), retU.SelectedIndex)
                ar(23) = returntokelvinAbsolute(CType(airData24.Text, Double), retU.SelectedIndex)
                ' This is the only line that reads airData25. With 25 points, 25 conversions run
                ' in field order before the sort, and any one that fails stops the click with
                ' nothing stored.
                ar(24) = returntokelvinAbsolute(CType(airData25.Text, Double), retU.SelectedIndex)
        End Select

        ' This sorts ascending in place, so ar(0) becomes the lowest temperature whatever order
        ' the fields were filled in. For example, 297.6, 295.4 and 299.1 K sort to 295.4, 297.6,
        ' 299.1, and 295.4 K is the value checked. Only ar(0) is read after this point.
        Array.Sort(ar)

        ' The thermostat value is converted with its own unit index, since it may be entered in a
        ' different unit from the return temperatures. The test is strict, so a thermostat equal
        ' to the lowest return temperature passes. With the lowest return at 295.4 K, a thermostat
        ' of 296.0 K is rejected and one of 295.4 K is accepted. A thermostat entry that does not
        ' parse throws here, still before anything is stored.
        If returntokelvinAbsolute(CType(editthermotemp.Text, Double), editthermotempUnit.SelectedIndex) > ar(0) Then
            ' This is an informational box with only an OK button. Closing it returns the user to
            ' the dialog to correct either the temperatures or the thermostat setting.
            MsgBox("The minimum value of Return Temperature data should not be specified below Thermostat setting.", vbOKOnly + vbInformation, "CoolSim")
            ' Leaving here skips both the store and the DialogResult assignment. The dialog stays
            ' open with every field as typed, and nothing from this click is saved.
            Exit Sub
        End If

        ' This stores the unit's data, and it runs only after every field in use has parsed and
        ' the thermostat check has passed. It comes before the DialogResult assignment, so if it
        ' throws, the dialog is not closed with OK.
        UpdateCrack()
        ' On a form shown with ShowDialog, setting DialogResult to a value other than None closes
        ' the form and hands OK back as the ShowDialog result.
        Me.DialogResult = DialogResult.OK

    End Sub


End Class
