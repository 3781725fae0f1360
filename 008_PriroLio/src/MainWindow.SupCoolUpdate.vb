Imports System.Drawing.Drawing2D
Imports Welvoro.CoolSim
Imports GraphicObjects
Imports Welvoro.RsfLib
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui
Imports PriroLio.GraphicObjects.GraphicObject

Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Security.Permissions


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "================== Entrance Functions ==================== "

#Region "================== Create Supplemental Cooling ================"


    ''' <summary>
    ''' Rebuilds the supplemental cooling unit at slot SupCool_count from the form. org_x and org_y
    ''' are the clicked screen point, and every part of the unit is placed there. The steps run in a
    ''' fixed order: copy the form values, size the per-section arrays, set flow rates and curves,
    ''' set the positions, work out the footprint, then draw. The drawing call at the end reads
    ''' everything written before it, so it has to stay last.
    ''' </summary>
    Sub SupCoolUpdate(ByVal org_x As Double, ByVal org_y As Double)


        ' make and model are stored as list positions. Further down, make is compared with
        ' SupCoolList.XDV, SupCoolList.XDO and the literal 2, and model is compared with 0 and 1.
        ' A SelectedIndex of -1, which means nothing is picked, matches none of these. In that
        ' case no flow-rate lookup, no built-in curve and no footprint block runs, and the drawing
        ' call still receives a zero-size footprint.
        SupCoolobject(SupCool_count).make = editSupMake.SelectedIndex
        ' model is only ever read inside a make branch. The same model number selects a different
        ' curve under make 0 than under make 1, so the two values together pick a table.
        SupCoolobject(SupCool_count).model = editSupModel.SelectedIndex

        ' visibility is set before any text is parsed. The unit therefore stays marked visible
        ' even when a later CDbl throws and the drawing call at the end is never reached.
        SupCoolobject(SupCool_count).visibility = True

        ' The name is stored exactly as typed. There is no trimming and no check for empty text,
        ' and it is passed unchanged to createSupCoolObject at the end.
        SupCoolobject(SupCool_count).name = createSupName.Text
        SupCoolobject(SupCool_count).visibility = True
        ' align is only ever compared with 0. Any other index, including -1, takes the
        ' swapped-sides branch in the footprint blocks, so in practice there are two orientations.
        SupCoolobject(SupCool_count).align = createSupAlign.SelectedIndex
        ' CDbl throws InvalidCastException on empty or non-numeric text. Fields written above this
        ' line keep their new values, so a bad entry leaves the unit partly updated. The same
        ' applies to every later CDbl on form text.
        SupCoolobject(SupCool_count).num = CDbl(createSupNum.Text)

        ' The thermostat value and its unit index are stored as a pair and are not read again in
        ' this method. Any code that uses the number needs thermoStatUnit to know its unit.
        SupCoolobject(SupCool_count).thermoStat = CDbl(createSupThermoStat.Text)
        SupCoolobject(SupCool_count).thermoStatUnit = createSupThermoStatUnit.SelectedIndex
        ' i indexes sections in the loop below. After the loop it is set back to 0, so the curve
        ' blocks read section 0.
        Dim i As Integer
        Dim coolcapindex As Integer
        ' j is the section count as an Integer, so a negative num gives a negative j. With j = -1,
        ' every ReDim below gives an empty array and the loop does not run. The later reads of
        ' freq(0) and fan(0) for make 0 or 1 with model 0 or 1 then throw
        ' IndexOutOfRangeException.
        Dim j As Integer

        ' j is an Integer, so a fractional count is rounded on the way in, with halves going to
        ' even: 2.5 becomes 2 and 3.5 becomes 4. Every per-section array below is sized from j.
        j = SupCoolobject(SupCool_count).num


        ' ReDim takes the upper bound, not the length, so each array gets j + 1 slots, indices 0
        ' to j. The loop below fills only 0 to j - 1. There is no Preserve, so each update drops
        ' whatever the arrays held before.
        ReDim SupCoolobject(SupCool_count).flowRate(j)
        ' Each unit array is sized the same as its value array. This keeps index i pointing at the
        ' same section in flowRate and flowRateUnit, in coolCap and coolCapUnit, and in each of
        ' the other pairs.
        ReDim SupCoolobject(SupCool_count).flowRateUnit(j)
        ' coolCap is filled from a single text box for every section. Nothing in this method
        ' derives it from the flow rate or from the curve.
        ReDim SupCoolobject(SupCool_count).coolCap(j)
        ReDim SupCoolobject(SupCool_count).coolCapUnit(j)
        ' tempDrop and supTemp only ever hold the typed values. The built-in curves below replace
        ' the flow rate for some makes, but they never overwrite these two.
        ReDim SupCoolobject(SupCool_count).tempDrop(j)
        ReDim SupCoolobject(SupCool_count).tempDropUnit(j)
        ReDim SupCoolobject(SupCool_count).supTemp(j)
        ReDim SupCoolobject(SupCool_count).supTempUnit(j)


        ' The graphic object arrays are resized here too and lose their previous contents on every
        ' update, the same as the value arrays.
        ReDim SupCoolobject(SupCool_count).statObject(j)
        ' statObject, cross_statobject, coilObject and cross_coilobject are only sized here. This
        ' method writes none of their elements, so after each update every slot holds its default
        ' value until other code fills it.
        ReDim SupCoolobject(SupCool_count).cross_statobject(j)
        ReDim SupCoolobject(SupCool_count).coilObject(j)
        ReDim SupCoolobject(SupCool_count).cross_coilobject(j)
        ' status is filled in the loop from the on checkbox. The whole array, including its extra
        ' slot j, is handed to createSupCoolObject.
        ReDim SupCoolobject(SupCool_count).status(j)


        ' This method writes no element of fan1object, fan2object or fan3object. They keep the
        ' default values the ReDim gave them.
        ReDim SupCoolobject(SupCool_count).fan1object(j)
        ReDim SupCoolobject(SupCool_count).fan2object(j)
        ReDim SupCoolobject(SupCool_count).fan3object(j)
        ' fan and freq hold list indices. fan is only compared with 0 and 1. The flow lookup needs
        ' freq to be exactly 0 or 1, while the curve blocks split freq only into 0 and not 0.
        ReDim SupCoolobject(SupCool_count).fan(j)
        ReDim SupCoolobject(SupCool_count).freq(j)
        ' fanstatus is filled for each section, but it is not passed to the drawing call, unlike
        ' status and coilstatus.
        ReDim SupCoolobject(SupCool_count).fanstatus(j)
        ReDim SupCoolobject(SupCool_count).coilstatus(j)

        ' The same control is read again just before the drawing call. That second read is the
        ' value passed to createSupCoolObject.
        SupCoolobject(SupCool_count).flowdir = createSupFlowDir.SelectedIndex

        ' coolSpec is stored as an index and is not read again in this method.
        SupCoolobject(SupCool_count).coolSpec = createSupCoolSpec.SelectedIndex

        ' With a count of 0 the body never runs. No flow rate, unit or status is set, and pcurve
        ' is not copied from LoadCurve1. The built-in curve blocks after the loop still run.
        For i = 0 To j - 1


            ' The typed values go in first. For makes 0 and 1 the flow-rate lookups below then
            ' overwrite flowRate and flowRateUnit, so the lookups have to stay after these lines.
            SupCoolobject(SupCool_count).flowRate(i) = CDbl(createSupFlowRate.Text)
            ' This stores the form's unit index. When a make 0 or make 1 lookup matches, it is
            ' replaced with frUnit, so the stored unit can differ from the one the form shows.
            SupCoolobject(SupCool_count).flowRateUnit(i) = (createSupFlowRateunit.SelectedIndex)
            ' The same text box is converted on every pass, so with j sections the same CDbl runs
            ' j times and gives the same number each time. Bad text throws on the first pass, at
            ' which point section 0 is only partly written.
            SupCoolobject(SupCool_count).tempDrop(i) = CDbl(createSupTempDrop.Text)
            SupCoolobject(SupCool_count).tempDropUnit(i) = (createSupTempDropUnit.SelectedIndex)
            SupCoolobject(SupCool_count).supTemp(i) = CDbl(createSupSupTemp.Text)
            SupCoolobject(SupCool_count).supTempUnit(i) = (createSupSupTempUnit.SelectedIndex)
            ' coolCap keeps the typed value for every make. No branch below replaces it.
            SupCoolobject(SupCool_count).coolCap(i) = CDbl(createSupCoolCap.Text)
            SupCoolobject(SupCool_count).coolCapUnit(i) = (createSupCoolCapUnit.SelectedIndex)
            ' Every section gets the same form values. This method never gives sections different
            ' settings.
            SupCoolobject(SupCool_count).status(i) = createsupcoolon.Checked
            ' fan takes part in the flow lookup only for make 0. For make 1 it is still stored and
            ' passed to the drawing call, but the lookup does not read it.
            SupCoolobject(SupCool_count).fan(i) = createSupCoolFanNum.SelectedIndex
            ' Worked trace for make 0: fan 1 with freq 0 passes the fan(i) = 1 test and then the
            ' freq(i) = 0 test, which gives the 833 entry. fan 0 with freq 1 gives the 500 entry.
            SupCoolobject(SupCool_count).freq(i) = createSupcoolFreq.SelectedIndex
            SupCoolobject(SupCool_count).fanstatus(i) = createsupcoolFanStatus.Checked
            ' coilstatus is passed to createSupCoolObject at the end, together with status and
            ' fan.
            SupCoolobject(SupCool_count).coilstatus(i) = createsupcoolCoilStatus.Checked

            ' for bruder
            If SupCoolobject(SupCool_count).make = SupCoolList.XDV Then
                ' Models 0 and 1 of make 0 use the same flow table. fan picks 417/500 or 833/1000,
                ' and freq picks the left or right value of each pair. In each pair the freq 1
                ' value is about 1.2 times the freq 0 value, for example 417 × 1.2 ≈ 500. A fan or
                ' freq value other than 0 or 1 matches no branch, and the typed flow rate and its
                ' unit stay.
                If SupCoolobject(SupCool_count).model = 0 Then   ' type N
                    ' The two fan tests are separate Ifs, not ElseIf. fan(i) holds one value, so
                    ' at most one of them matches.
                    If SupCoolobject(SupCool_count).fan(i) = 0 Then
                        ' Inside each fan branch the freq tests are also separate Ifs, and at most
                        ' one matches. A freq of 2 matches neither, so no value is set.
                        If SupCoolobject(SupCool_count).freq(i) = 0 Then

                            ' The table value is read as unit index 0, converted to SI, then
                            ' converted to the current frUnit. flowRateUnit is set to frUnit to
                            ' match. Setting only the number would leave it paired with the unit
                            ' typed in the form.
                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(417, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If

                        If SupCoolobject(SupCool_count).freq(i) = 1 Then

                            ' The conversion follows the same path as the 417 line: the entry is
                            ' read as unit index 0, converted to SI, then expressed in frUnit, and
                            ' frUnit is stored as its unit.
                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(500, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                    End If

                    If SupCoolobject(SupCool_count).fan(i) = 1 Then
                        If SupCoolobject(SupCool_count).freq(i) = 0 Then

                            ' The fan 1 pair is close to twice the fan 0 pair: 417 × 2 = 834
                            ' against 833, and 500 × 2 = 1000.
                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(833, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If

                        If SupCoolobject(SupCool_count).freq(i) = 1 Then

                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(1000, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                    End If

                End If
                ' This If follows the model 0 block instead of being an ElseIf, and model can
                ' match only one of the two. The four values below are the same as for model 0, so
                ' under make 0 the model changes the curve but not the flow rate.
                If SupCoolobject(SupCool_count).model = 1 Then    'type M
                    If SupCoolobject(SupCool_count).fan(i) = 0 Then
                        If SupCoolobject(SupCool_count).freq(i) = 0 Then

                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(417, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                        If SupCoolobject(SupCool_count).freq(i) = 1 Then

                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(500, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                    End If
                    If SupCoolobject(SupCool_count).fan(i) = 1 Then
                        If SupCoolobject(SupCool_count).freq(i) = 0 Then

                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(833, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                        If SupCoolobject(SupCool_count).freq(i) = 1 Then

                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(1000, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                    End If

                End If
            Else
                ' For make 1 the fan size is not checked. Only freq picks the flow rate, 2250 or
                ' 2700 (2250 × 1.2 = 2700). Both models share these values.
                If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then


                    ' For make 1 the fan index is never checked. A fan of 2 or -1 still gets 2250
                    ' or 2700 here, whereas under make 0 it would keep the typed flow rate.
                    If SupCoolobject(SupCool_count).model = 0 Then
                        If SupCoolobject(SupCool_count).freq(i) = 0 Then

                            ' 2250 goes through the same conversion path as the make 0 values,
                            ' read as unit index 0 and stored in frUnit. This keeps flowRate and
                            ' flowRateUnit paired for make 1 as well.
                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(2250, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                        If SupCoolobject(SupCool_count).freq(i) = 1 Then

                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(2700, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                    End If

                    ' A make 1 model other than 0 or 1 skips both blocks and keeps the typed flow
                    ' rate and its unit.
                    If SupCoolobject(SupCool_count).model = 1 Then
                        If SupCoolobject(SupCool_count).freq(i) = 0 Then


                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(2250, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                        If SupCoolobject(SupCool_count).freq(i) = 1 Then

                            SupCoolobject(SupCool_count).flowRate(i) = returnFlowUsingUnit(returnFlowtoSi(2700, 0), frUnit)
                            SupCoolobject(SupCool_count).flowRateUnit(i) = frUnit
                        End If
                    End If
                End If

            End If

            ' This copy from LoadCurve1 is repeated on every pass and gives the same result each
            ' time. For make 0 or 1 with model 0 or 1, the built-in curves after the loop replace
            ' it. Only other make and model values keep the LoadCurve1 copy.
            SupCoolobject(SupCool_count).pcurve.num = LoadCurve1.num

            SupCoolobject(SupCool_count).pcurve.method = LoadCurve1.method

            ' The curve's own flowRate and its unit index are copied as they are. They are not
            ' converted to frUnit, unlike the section flow rates above.
            SupCoolobject(SupCool_count).pcurve.flowRate = LoadCurve1.flowRate
            SupCoolobject(SupCool_count).pcurve.flowRateUnit = LoadCurve1.flowRateUnit

            SupCoolobject(SupCool_count).pcurve.method = LoadCurve1.method

            ' tstat and every unit selector are copied from LoadCurve1 here. For the make and
            ' model pairs that have a built-in curve, the blocks below replace tstat with 85 and
            ' set all of these selectors to 0.
            SupCoolobject(SupCool_count).pcurve.tstat = LoadCurve1.tstat
            SupCoolobject(SupCool_count).pcurve.tstatu = LoadCurve1.tstatu
            SupCoolobject(SupCool_count).pcurve.retu = LoadCurve1.retu

            SupCoolobject(SupCool_count).pcurve.tempu = LoadCurve1.tempu
            SupCoolobject(SupCool_count).pcurve.dropu = LoadCurve1.dropu
            SupCoolobject(SupCool_count).pcurve.heatu = LoadCurve1.heatu

            ' Like the arrays above, each curve array gets num + 1 slots, and the copy loop fills
            ' 0 to num - 1.
            ReDim SupCoolobject(SupCool_count).pcurve.data1(SupCoolobject(SupCool_count).pcurve.num)
            ' If LoadCurve1.num is 0, each of these arrays gets a single slot and the copy loop
            ' below does not run. pcurve then holds a zero-row curve with one default slot in each
            ' column.
            ReDim SupCoolobject(SupCool_count).pcurve.data2(SupCoolobject(SupCool_count).pcurve.num)
            ReDim SupCoolobject(SupCool_count).pcurve.data3(SupCoolobject(SupCool_count).pcurve.num)
            ReDim SupCoolobject(SupCool_count).pcurve.data4(SupCoolobject(SupCool_count).pcurve.num)
            ReDim SupCoolobject(SupCool_count).pcurve.data5(SupCoolobject(SupCool_count).pcurve.num)
            ReDim SupCoolobject(SupCool_count).pcurve.atu(SupCoolobject(SupCool_count).pcurve.num)
            ReDim SupCoolobject(SupCool_count).pcurve.hru(SupCoolobject(SupCool_count).pcurve.num)
            ReDim SupCoolobject(SupCool_count).pcurve.stu(SupCoolobject(SupCool_count).pcurve.num)
            ReDim SupCoolobject(SupCool_count).pcurve.tdu(SupCoolobject(SupCool_count).pcurve.num)

            ' The loop reads LoadCurve1's arrays up to index num - 1, so each of them must hold at
            ' least num entries. A shorter array throws IndexOutOfRangeException partway through
            ' the copy, leaving pcurve partly filled.
            For q = 0 To SupCoolobject(SupCool_count).pcurve.num - 1

                ' pcurve's arrays are the new ones made by the ReDim above and are filled element
                ' by element. Resizing or replacing LoadCurve1's arrays later therefore does not
                ' change pcurve.
                SupCoolobject(SupCool_count).pcurve.data1(q) = LoadCurve1.data1(q)
                SupCoolobject(SupCool_count).pcurve.data2(q) = LoadCurve1.data2(q)
                SupCoolobject(SupCool_count).pcurve.data3(q) = LoadCurve1.data3(q)
                SupCoolobject(SupCool_count).pcurve.data4(q) = LoadCurve1.data4(q)
                SupCoolobject(SupCool_count).pcurve.data5(q) = LoadCurve1.data5(q)

                ' atu is copied whatever the method is, unlike hru, stu and tdu just below.
                SupCoolobject(SupCool_count).pcurve.atu(q) = LoadCurve1.atu(q)
                ' Only the unit array that matches method is copied. The other two keep the values
                ' ReDim gave them.
                If SupCoolobject(SupCool_count).pcurve.method = 0 Then SupCoolobject(SupCool_count).pcurve.hru(q) = LoadCurve1.hru(q)
                ' A method outside 0 to 2 copies none of the three unit arrays, so all three keep
                ' their ReDim defaults.
                If SupCoolobject(SupCool_count).pcurve.method = 1 Then SupCoolobject(SupCool_count).pcurve.stu(q) = LoadCurve1.stu(q)
                If SupCoolobject(SupCool_count).pcurve.method = 2 Then SupCoolobject(SupCool_count).pcurve.tdu(q) = LoadCurve1.tdu(q)

            Next

        Next

        ' Every section holds the same fan and freq, so the curves below read section 0.
        i = 0

        ' ---  Bruder
        If SupCoolobject(SupCool_count).make = SupCoolList.XDV Then
            ' If fan(0) is neither 0 nor 1, num, tstat, the unit selectors and the array sizes are
            ' still set, but no data row is written. The curve then has 17 or 13 rows, all holding
            ' ReDim defaults.
            If SupCoolobject(SupCool_count).model = 0 Then   ' bruder type N pump

                ' Each built-in curve is a table of rows with data1 to data5 per row. data1 rises
                ' from 85 to 122 down the rows. num says how many rows are in use.
                SupCoolobject(SupCool_count).pcurve.num = 17
                ' Every built-in curve uses method 0, so the clearing loops below only ever touch
                ' hru among the three method unit arrays.
                SupCoolobject(SupCool_count).pcurve.method = 0

                ' tstat matches data1 of the first row, 85.
                SupCoolobject(SupCool_count).pcurve.tstat = 85
                ' The built-in numbers are written against unit index 0, so every curve unit
                ' selector is reset to 0 here. Keeping a unit chosen for LoadCurve1 would pair it
                ' with these numbers.
                SupCoolobject(SupCool_count).pcurve.tstatu = 0
                SupCoolobject(SupCool_count).pcurve.retu = 0

                SupCoolobject(SupCool_count).pcurve.tempu = 0
                SupCoolobject(SupCool_count).pcurve.dropu = 0
                SupCoolobject(SupCool_count).pcurve.heatu = 0

                ' The arrays are resized after num is set, so they get 18 slots, indices 0 to 17.
                ' This discards the LoadCurve1 copy made in the loop.
                ReDim SupCoolobject(SupCool_count).pcurve.data1(SupCoolobject(SupCool_count).pcurve.num)
                ' Each ReDim creates a fresh array. Rows that a table below does not write, slot
                ' 17 for the long tables and slots 13 to 17 for the short ones, hold defaults
                ' rather than anything left over from LoadCurve1.
                ReDim SupCoolobject(SupCool_count).pcurve.data2(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.data3(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.data4(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.data5(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.atu(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.hru(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.stu(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.tdu(SupCoolobject(SupCool_count).pcurve.num)

                '  3.5t 417 cfm
                '  3.5t 500 cfm
                '  7.5t 833 cfm
                '  7.5t 1000 cfm
                If SupCoolobject(SupCool_count).freq(i) = 0 Then

                    ' In this table data2 and data4 are equal in every row, and data3 + data5 =
                    ' data1 in every row, for example 66.4 + 18.6 = 85. From the 103 row on, data2
                    ' stays at 4.35 and data5 at 28.3, while data3 rises step for step with data1.
                    If SupCoolobject(SupCool_count).fan(i) = 0 Then    '3.5t
                        ' The data1 keys step unevenly (85, 86, 90, 92, 93, 95, 98, 100, 103 and
                        ' so on up to 122), so a row index does not map linearly to a data1 value.
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' Before it goes flat, data2 rises unevenly: the step from 85 to 86 adds
                        ' 0.088, and the step from 86 to 90 adds 0.35.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 2.865
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 2.865
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 66.4
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 18.6

                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 2.953
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 2.953
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 66.8
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 19.2

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 3.303
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 3.303
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 68.5
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 21.5

                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 3.478
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 3.478
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 69.4
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 22.6

                        SupCoolobject(SupCool_count).pcurve.data1(4) = 93
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 3.565
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 3.565
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 69.8
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 23.2

                        SupCoolobject(SupCool_count).pcurve.data1(5) = 95
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 3.74
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 3.74
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 70.7
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 24.3

                        SupCoolobject(SupCool_count).pcurve.data1(6) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 4.003
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 4.003
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 72
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 26

                        SupCoolobject(SupCool_count).pcurve.data1(7) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 4.178
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 4.178
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 72.8
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 27.2

                        ' Row 8 is the first flat row. data2 and data4 hold 4.35 from here through
                        ' row 16.
                        SupCoolobject(SupCool_count).pcurve.data1(8) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 74.7
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(9) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 75.7
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(10) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 76.7
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(11) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 77.7
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(12) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 79.7
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(13) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(13) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(13) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(13) = 81.7
                        SupCoolobject(SupCool_count).pcurve.data5(13) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(14) = 113
                        SupCoolobject(SupCool_count).pcurve.data2(14) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(14) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(14) = 84.7
                        SupCoolobject(SupCool_count).pcurve.data5(14) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(15) = 116
                        SupCoolobject(SupCool_count).pcurve.data2(15) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(15) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(15) = 87.7
                        SupCoolobject(SupCool_count).pcurve.data5(15) = 28.3

                        ' Row 16 is the last row written, index num - 1. Slot 17 from the ReDim
                        ' keeps its default and lies outside the num rows.
                        SupCoolobject(SupCool_count).pcurve.data1(16) = 122
                        SupCoolobject(SupCool_count).pcurve.data2(16) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(16) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(16) = 93.7
                        SupCoolobject(SupCool_count).pcurve.data5(16) = 28.3
                    End If


                    ' data1, data3 and data5 match the fan 0 table row for row. data2 and data4
                    ' are about twice the fan 0 values, for example 2.865 becomes 5.7307, and the
                    ' flat top 4.35 becomes 8.7.
                    If SupCoolobject(SupCool_count).fan(i) = 1 Then    '7.5t
                        ' This table uses the same data1 keys as the fan 0 table, so each data1
                        ' value sits at the same row index in both.
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' A check of the doubling: row 7 holds 8.3572 against 4.178 in the fan 0
                        ' table, a ratio of about 2.0003.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 5.7307
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 5.7307
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 66.4
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 18.6

                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 5.9058
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 5.9058
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 66.8
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 19.2

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 6.6062
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 6.6062
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 68.5
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 21.5

                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 6.9564
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 6.9564
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 69.4
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 22.6

                        SupCoolobject(SupCool_count).pcurve.data1(4) = 93
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 7.1315
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 7.1315
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 69.8
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 23.2

                        SupCoolobject(SupCool_count).pcurve.data1(5) = 95
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 7.4817
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 7.4817
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 70.7
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 24.3

                        SupCoolobject(SupCool_count).pcurve.data1(6) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 8.007
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 8.007
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 72
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 26

                        SupCoolobject(SupCool_count).pcurve.data1(7) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 8.3572
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 8.3572
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 72.8
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 27.2

                        SupCoolobject(SupCool_count).pcurve.data1(8) = 103
                        ' From row 8 on, data2 and data4 are exactly 8.7, which is 2 × 4.35 from
                        ' the fan 0 table.
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 74.7
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(9) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 75.7
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(10) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 76.7
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(11) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 77.7
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(12) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 79.7
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(13) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(13) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(13) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(13) = 81.7
                        SupCoolobject(SupCool_count).pcurve.data5(13) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(14) = 113
                        SupCoolobject(SupCool_count).pcurve.data2(14) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(14) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(14) = 84.7
                        SupCoolobject(SupCool_count).pcurve.data5(14) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(15) = 116
                        SupCoolobject(SupCool_count).pcurve.data2(15) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(15) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(15) = 87.7
                        SupCoolobject(SupCool_count).pcurve.data5(15) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(16) = 122
                        SupCoolobject(SupCool_count).pcurve.data2(16) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(16) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(16) = 93.7
                        SupCoolobject(SupCool_count).pcurve.data5(16) = 28.3
                    End If
                Else
                    ' This Else runs for every freq other than 0, including -1 and 2, not only for
                    ' 1. Such a freq gets the 13-row curve, while the flow lookup above, which
                    ' needs exactly 0 or 1, leaves the typed flow rate in place.
                    SupCoolobject(SupCool_count).pcurve.num = 13


                    ' At this freq the rows are written only for indices 0 to 12, data1 from 85 to
                    ' 110. data2 reaches its flat 4.35 at the 95 row, earlier than in the freq 0
                    ' table. data3 + data5 = data1 still holds, for example 66.7 + 28.3 = 95.
                    If SupCoolobject(SupCool_count).fan(i) = 0 Then    '3.5t
                        ' The 13-row tables use the data1 keys 85, 86, 90, 92, 95, 98, 100, 103,
                        ' 104, 105, 106, 108 and 110. Compared with the 17-row keys, 93, 113, 116
                        ' and 122 are missing.
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' data2 starts higher than in the freq 0 table, 3.216 against 2.865 at the
                        ' 85 row, and rises faster, which is why it already reaches 4.35 at the 95
                        ' row.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 3.216
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 3.216
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 64.1
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 20.9

                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 3.329
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 3.329
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 64.4
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 21.6

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 3.782
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 3.782
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 65.4
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 24.6

                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 4.008
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 4.008
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 65.9
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 26.1

                        ' Row 4 is the first flat row in this table. data2 and data4 hold 4.35 and
                        ' data5 holds 28.3 from here through row 12.
                        SupCoolobject(SupCool_count).pcurve.data1(4) = 95
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 66.7
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(5) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 69.7
                        ' From row 4 on, data3 equals data1 - 28.3, for example 98 - 28.3 = 69.7.
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(6) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 71.7
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(7) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 74.7
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(8) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 75.7
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(9) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 76.7
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(10) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 77.7
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(11) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 79.7
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 28.3

                        ' Row 12 is index num - 1. The arrays were sized while num was 17, so
                        ' slots 13 to 17 keep their ReDim defaults.
                        SupCoolobject(SupCool_count).pcurve.data1(12) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 4.35
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 81.7
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 28.3

                    End If


                    ' This is the fan 0 table at this freq with data2 and data4 doubled: 3.216
                    ' becomes 6.4335, and the flat 4.35 becomes 8.7.
                    If SupCoolobject(SupCool_count).fan(i) = 1 Then    '7.5t
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' The ratio here is 6.4335 / 3.216 ≈ 2.0004. Row 3 shows the same near
                        ' doubling: 8.0162 against 4.008.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 6.4335
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 6.4335
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 64.1
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 20.9

                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 6.6596
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 6.6596
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 64.4
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 21.6

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 7.564
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 7.564
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 65.4
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 24.6

                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 8.0162
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 8.0162
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 65.9
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 26.1

                        SupCoolobject(SupCool_count).pcurve.data1(4) = 95
                        ' From row 4 on, data2 and data4 hold exactly 8.7.
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 66.7
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(5) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 69.7
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(6) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 71.7
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(7) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 74.7
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(8) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 75.7
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(9) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 76.7
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(10) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 77.7
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(11) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 79.7
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(12) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 8.7
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 81.7
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 28.3

                    End If
                End If

                ' Only atu and, since method is 0, hru are cleared, for rows 0 to num - 1. stu and
                ' tdu are left as ReDim made them.
                For k = 0 To SupCoolobject(SupCool_count).pcurve.num - 1
                    SupCoolobject(SupCool_count).pcurve.atu(k) = 0
                    If SupCoolobject(SupCool_count).pcurve.method = 0 Then SupCoolobject(SupCool_count).pcurve.hru(k) = 0
                    If SupCoolobject(SupCool_count).pcurve.method = 1 Then SupCoolobject(SupCool_count).pcurve.stu(k) = 0
                    If SupCoolobject(SupCool_count).pcurve.method = 2 Then SupCoolobject(SupCool_count).pcurve.tdu(k) = 0
                Next

            End If    ' end of bruder model type
            ' This is a separate If, not ElseIf. A make 0 model other than 0 or 1 matches neither
            ' block and keeps the LoadCurve1 copy.
            If SupCoolobject(SupCool_count).model = 1 Then              ' bruder type M pump

                ' This block sets num, method, tstat and every unit selector exactly as the model
                ' 0 block does, so the two make 0 models differ only in their data rows.
                SupCoolobject(SupCool_count).pcurve.num = 17
                SupCoolobject(SupCool_count).pcurve.method = 0

                SupCoolobject(SupCool_count).pcurve.tstat = 85
                SupCoolobject(SupCool_count).pcurve.tstatu = 0
                SupCoolobject(SupCool_count).pcurve.retu = 0

                SupCoolobject(SupCool_count).pcurve.tempu = 0
                SupCoolobject(SupCool_count).pcurve.dropu = 0
                SupCoolobject(SupCool_count).pcurve.heatu = 0

                ReDim SupCoolobject(SupCool_count).pcurve.data1(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.data2(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.data3(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.data4(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.data5(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.atu(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.hru(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.stu(SupCoolobject(SupCool_count).pcurve.num)
                ReDim SupCoolobject(SupCool_count).pcurve.tdu(SupCoolobject(SupCool_count).pcurve.num)

                ' This table has no flat top in data3. data3 + data5 = data1 in every row, for
                ' example 84 + 38 = 122, and data5 keeps rising to 38 at 116.
                If SupCoolobject(SupCool_count).freq(i) = 0 Then

                    ' data2 rises through the 113 row and stays at 5.85 for 116 and 122.
                    If SupCoolobject(SupCool_count).fan(i) = 0 Then    '3.5t
                        ' The data1 keys match the model 0 freq 0 table row for row, but the other
                        ' columns differ. At the 85 row, data2, data3 and data5 are 2.888, 66.2
                        ' and 18.8 here, against 2.865, 66.4 and 18.6 for model 0.
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 2.888
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 2.888
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 66.2
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 18.8

                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 2.983
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 2.983
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 66.6
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 19.4

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 3.364
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 3.364
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 68.1
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 21.9

                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 3.554
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 3.554
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 68.9
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 23.1

                        SupCoolobject(SupCool_count).pcurve.data1(4) = 93
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 3.649
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 3.649
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 69.3
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 23.7

                        SupCoolobject(SupCool_count).pcurve.data1(5) = 95
                        ' In this table data2 grows by roughly 0.095 per unit of data1. For
                        ' example, (4.316 - 4.125) / 2 = 0.0955 between the 98 and 100 rows, and
                        ' 2.983 - 2.888 = 0.095 between 85 and 86.
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 3.84
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 3.84
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 70.0
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 25.0

                        SupCoolobject(SupCool_count).pcurve.data1(6) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 4.125
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 4.125
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 71.2
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 26.8

                        SupCoolobject(SupCool_count).pcurve.data1(7) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 4.316
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 4.316
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 71.9
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 28.1

                        SupCoolobject(SupCool_count).pcurve.data1(8) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 4.601
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 4.601
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 73.1
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 29.9

                        SupCoolobject(SupCool_count).pcurve.data1(9) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 4.696
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 4.696
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 73.5
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 30.5

                        SupCoolobject(SupCool_count).pcurve.data1(10) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 4.792
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 4.792
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 73.8
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 31.2

                        SupCoolobject(SupCool_count).pcurve.data1(11) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 4.887
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 4.887
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 74.2
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 31.8

                        SupCoolobject(SupCool_count).pcurve.data1(12) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 5.077
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 5.077
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 75.0
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 33.0

                        SupCoolobject(SupCool_count).pcurve.data1(13) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(13) = 5.268
                        SupCoolobject(SupCool_count).pcurve.data4(13) = 5.268
                        SupCoolobject(SupCool_count).pcurve.data3(13) = 75.8
                        SupCoolobject(SupCool_count).pcurve.data5(13) = 34.2

                        SupCoolobject(SupCool_count).pcurve.data1(14) = 113
                        SupCoolobject(SupCool_count).pcurve.data2(14) = 5.553
                        SupCoolobject(SupCool_count).pcurve.data4(14) = 5.553
                        SupCoolobject(SupCool_count).pcurve.data3(14) = 76.9
                        SupCoolobject(SupCool_count).pcurve.data5(14) = 36.1

                        ' Row 15 is where data2 stops rising. Row 16 repeats 5.85 in data2 and 38
                        ' in data5, and only data3 moves up, to 84.
                        SupCoolobject(SupCool_count).pcurve.data1(15) = 116
                        SupCoolobject(SupCool_count).pcurve.data2(15) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data4(15) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data3(15) = 78
                        SupCoolobject(SupCool_count).pcurve.data5(15) = 38

                        SupCoolobject(SupCool_count).pcurve.data1(16) = 122
                        SupCoolobject(SupCool_count).pcurve.data2(16) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data4(16) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data3(16) = 84
                        SupCoolobject(SupCool_count).pcurve.data5(16) = 38
                    End If


                    ' This is the fan 0 table with data2 and data4 doubled, about 2 × 2.888 =
                    ' 5.776, and the flat 5.85 becomes 11.7. The other columns are unchanged.
                    If SupCoolobject(SupCool_count).fan(i) = 1 Then    '7.5t
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' 5.776 is exactly 2 × 2.888. Later rows keep close to that ratio: for
                        ' example, 9.2032 is 2 × 4.6016, just above the 4.601 in the fan 0 table.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 5.776
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 5.776
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 66.2
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 18.8

                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 5.9664
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 5.9664
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 66.6
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 19.4

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 6.728
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 6.728
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 68.1
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 21.9

                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 7.108
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 7.108
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 68.9
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 23.1

                        SupCoolobject(SupCool_count).pcurve.data1(4) = 93
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 7.2992
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 7.2992
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 69.3
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 23.7

                        SupCoolobject(SupCool_count).pcurve.data1(5) = 95
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 7.68
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 7.68
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 70
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 25

                        SupCoolobject(SupCool_count).pcurve.data1(6) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 8.2512
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 8.2512
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 71.2
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 26.8

                        SupCoolobject(SupCool_count).pcurve.data1(7) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 8.632
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 8.632
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 71.9
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 28.1

                        SupCoolobject(SupCool_count).pcurve.data1(8) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 9.2032
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 9.2032
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 73.1
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 29.9

                        SupCoolobject(SupCool_count).pcurve.data1(9) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 9.3936
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 9.3936
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 73.5
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 30.5

                        SupCoolobject(SupCool_count).pcurve.data1(10) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 9.584
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 9.584
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 73.8
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 31.2

                        SupCoolobject(SupCool_count).pcurve.data1(11) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 9.7744
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 9.7744
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 74.2
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 31.8

                        SupCoolobject(SupCool_count).pcurve.data1(12) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 10.1552
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 10.1552
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 75.0
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 33.0

                        SupCoolobject(SupCool_count).pcurve.data1(13) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(13) = 10.536
                        SupCoolobject(SupCool_count).pcurve.data4(13) = 10.536
                        SupCoolobject(SupCool_count).pcurve.data3(13) = 75.8
                        SupCoolobject(SupCool_count).pcurve.data5(13) = 34.2

                        SupCoolobject(SupCool_count).pcurve.data1(14) = 113
                        SupCoolobject(SupCool_count).pcurve.data2(14) = 11.1072
                        SupCoolobject(SupCool_count).pcurve.data4(14) = 11.1072
                        SupCoolobject(SupCool_count).pcurve.data3(14) = 76.9
                        SupCoolobject(SupCool_count).pcurve.data5(14) = 36.1

                        SupCoolobject(SupCool_count).pcurve.data1(15) = 116
                        ' Rows 15 and 16 hold 11.7, exactly 2 × 5.85.
                        SupCoolobject(SupCool_count).pcurve.data2(15) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data4(15) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data3(15) = 78
                        SupCoolobject(SupCool_count).pcurve.data5(15) = 38

                        SupCoolobject(SupCool_count).pcurve.data1(16) = 122
                        SupCoolobject(SupCool_count).pcurve.data2(16) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data4(16) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data3(16) = 84
                        SupCoolobject(SupCool_count).pcurve.data5(16) = 38
                    End If
                Else
                    ' As with model 0, any freq other than 0 lands here and gets 13 rows. The
                    ' arrays still have the 18 slots from the ReDim done while num was 17.
                    SupCoolobject(SupCool_count).pcurve.num = 13


                    ' This fills rows 0 to 12 (85 to 110). data2 reaches 5.85 at the 106 row and
                    ' stays there, while data3 rises with data1 and data5 stays at 38.
                    If SupCoolobject(SupCool_count).fan(i) = 0 Then    '3.5t
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' At this freq data2 starts at 3.318 against 2.888 at freq 0, and data5
                        ' starts higher too, 21.6 against 18.8 at the 85 row. data3 + data5 =
                        ' data1 holds in every row, for example 65.6 + 29.4 = 95.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 3.318
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 3.318
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 63.4
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 21.6

                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 3.438
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 3.438
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 63.6
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 22.4

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 3.922
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 3.922
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 64.5
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 25.5

                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 4.163
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 4.163
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 64.9
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 27.1

                        SupCoolobject(SupCool_count).pcurve.data1(4) = 95
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 4.526
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 4.526
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 65.6
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 29.4

                        SupCoolobject(SupCool_count).pcurve.data1(5) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 4.888
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 4.888
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 66.2
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 31.8

                        SupCoolobject(SupCool_count).pcurve.data1(6) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 5.13
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 5.13
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 66.7
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 33.3

                        SupCoolobject(SupCool_count).pcurve.data1(7) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 5.492
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 5.492
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 67.3
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 35.7

                        SupCoolobject(SupCool_count).pcurve.data1(8) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 5.613
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 5.613
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 67.5
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 36.5

                        SupCoolobject(SupCool_count).pcurve.data1(9) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 5.734
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 5.734
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 67.7
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 37.3

                        ' Row 10 is the first flat row. data3 = 106 - 38 = 68, and from here data3
                        ' rises one for one with data1, reaching 72 at 110.
                        SupCoolobject(SupCool_count).pcurve.data1(10) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 68.0
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 38.0

                        SupCoolobject(SupCool_count).pcurve.data1(11) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 70
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 38

                        SupCoolobject(SupCool_count).pcurve.data1(12) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 5.85
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 72
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 38
                    End If


                    ' This is the fan 0 table above with data2 and data4 doubled: 3.318 becomes
                    ' 6.636, and 5.85 becomes 11.7.
                    If SupCoolobject(SupCool_count).fan(i) = 1 Then    '7.5t
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' 6.636 is exactly 2 × 3.318, and 10.26 in row 6 is exactly 2 × 5.13.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 6.636
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 6.636
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 63.4
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 21.6

                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 6.8776
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 6.8776
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 63.6
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 22.4

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 7.844
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 7.844
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 64.5
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 25.5

                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 8.3272
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 8.3272
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 64.9
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 27.1

                        SupCoolobject(SupCool_count).pcurve.data1(4) = 95
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 9.052
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 9.052
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 65.6
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 29.4

                        SupCoolobject(SupCool_count).pcurve.data1(5) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 9.7768
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 9.7768
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 66.2
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 31.8

                        SupCoolobject(SupCool_count).pcurve.data1(6) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 10.26
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 10.26
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 66.7
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 33.3

                        SupCoolobject(SupCool_count).pcurve.data1(7) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 10.9848
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 10.9848
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 67.3
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 35.7

                        SupCoolobject(SupCool_count).pcurve.data1(8) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 11.2264
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 11.2264
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 67.5
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 36.5

                        SupCoolobject(SupCool_count).pcurve.data1(9) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 11.468
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 11.468
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 67.7
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 37.3

                        SupCoolobject(SupCool_count).pcurve.data1(10) = 106
                        ' Rows 10 to 12 hold 11.7, which is twice the 5.85 in the fan 0 table.
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 68.0
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 38.0

                        SupCoolobject(SupCool_count).pcurve.data1(11) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 70
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 38

                        SupCoolobject(SupCool_count).pcurve.data1(12) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 11.7
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 72
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 38
                    End If
                End If


                ' This clears the same rows and arrays as the make 0 model 0 loop: atu, and hru
                ' because method is 0.
                For k = 0 To SupCoolobject(SupCool_count).pcurve.num - 1

                    SupCoolobject(SupCool_count).pcurve.atu(k) = 0
                    If SupCoolobject(SupCool_count).pcurve.method = 0 Then SupCoolobject(SupCool_count).pcurve.hru(k) = 0
                    If SupCoolobject(SupCool_count).pcurve.method = 1 Then SupCoolobject(SupCool_count).pcurve.stu(k) = 0
                    If SupCoolobject(SupCool_count).pcurve.method = 2 Then SupCoolobject(SupCool_count).pcurve.tdu(k) = 0
                Next

            End If
        Else
            ' For make 1 the curves depend only on model and freq. The fan size picked in the form
            ' is not read here.
            If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then   ' for carrier pump

                ' A make 1 model other than 0 or 1 matches neither block, so the LoadCurve1 copy
                ' made in the loop stays in pcurve, just as it does for make 2.
                If SupCoolobject(SupCool_count).model = 0 Then  ' for carrier model type N
                    ' num, method, tstat and the unit selectors are set the same way as in the
                    ' make 0 blocks. Every built-in curve therefore starts with tstat 85 and every
                    ' selector at 0.
                    SupCoolobject(SupCool_count).pcurve.num = 17
                    SupCoolobject(SupCool_count).pcurve.method = 0

                    SupCoolobject(SupCool_count).pcurve.tstat = 85
                    SupCoolobject(SupCool_count).pcurve.tstatu = 0
                    SupCoolobject(SupCool_count).pcurve.retu = 0

                    SupCoolobject(SupCool_count).pcurve.tempu = 0
                    SupCoolobject(SupCool_count).pcurve.dropu = 0
                    SupCoolobject(SupCool_count).pcurve.heatu = 0

                    ReDim SupCoolobject(SupCool_count).pcurve.data1(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.data2(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.data3(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.data4(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.data5(SupCoolobject(SupCool_count).pcurve.num)
                    ' atu and the three method unit arrays are resized together with the data
                    ' columns, so every column has the same 18 slots.
                    ReDim SupCoolobject(SupCool_count).pcurve.atu(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.hru(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.stu(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.tdu(SupCoolobject(SupCool_count).pcurve.num)

                    ' data2 stops rising at 17.5 from the 93 row. After that data5 stays at 21.1
                    ' and data3 rises step for step with data1, for example 71.9 + 21.1 = 93.
                    If SupCoolobject(SupCool_count).freq(i) = 0 Then
                        ' data3 + data5 = data1 holds in every row of this table, for example 68.2
                        ' + 16.8 = 85 and 100.9 + 21.1 = 122.
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 13.9515
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 13.9515
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 68.2
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 16.8
                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        ' Until it caps, data2 rises linearly at 0.4535 per unit of data1. The
                        ' steps 14.405 - 13.9515, (16.219 - 14.405) / 4 and (17.126 - 16.219) / 2
                        ' all equal 0.4535.
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 14.405
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 14.405
                        SupCoolobject(SupCool_count).pcurve.data3(1) = 68.7
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 17.3
                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 16.219
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 16.219
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 70.5
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 19.5
                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 17.126
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 17.126
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 71.4
                        SupCoolobject(SupCool_count).pcurve.data5(3) = 20.6
                        SupCoolobject(SupCool_count).pcurve.data1(4) = 93
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 71.9
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(5) = 95
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 73.9
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(6) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(6) = 76.9
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(7) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(7) = 78.9
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(8) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(8) = 81.9
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(9) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 82.9
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(10) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 83.9
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(11) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 84.9
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(12) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 86.9
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(13) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(13) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(13) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(13) = 88.9
                        SupCoolobject(SupCool_count).pcurve.data5(13) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(14) = 113
                        SupCoolobject(SupCool_count).pcurve.data2(14) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(14) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(14) = 91.9
                        SupCoolobject(SupCool_count).pcurve.data5(14) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(15) = 116
                        SupCoolobject(SupCool_count).pcurve.data2(15) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(15) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(15) = 94.9
                        SupCoolobject(SupCool_count).pcurve.data5(15) = 21.1
                        ' Row 16 is index num - 1 = 16, so slot 17 keeps its ReDim default.
                        SupCoolobject(SupCool_count).pcurve.data1(16) = 122
                        SupCoolobject(SupCool_count).pcurve.data2(16) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(16) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(16) = 100.9
                        SupCoolobject(SupCool_count).pcurve.data5(16) = 21.1

                    Else
                        ' This sets num to 13, as it writes rows 0 to 12
                        ' only, 85 to 110, and data2 is already at 17.5 from the 92 row.
                        SupCoolobject(SupCool_count).pcurve.num = 13
                        ' From the 95 row to the 110 row this table matches the freq 0 table in
                        ' every column, for example 17.5, 73.9 and 21.1 at the 95 row. Only rows 0
                        ' to 3 differ.
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' data2 starts at 15.823 against 13.9515 at freq 0. data3 + data5 = data1
                        ' still holds, for example 66.0 + 19.0 = 85.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 15.823
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 15.823

                        SupCoolobject(SupCool_count).pcurve.data3(0) = 66.0
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 19.0
                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 16.158
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 16.158

                        SupCoolobject(SupCool_count).pcurve.data3(1) = 66.5
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 19.5

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        ' In the 90 row data2 is 17.498, just under its flat value, and data5
                        ' already sits at its flat 21.1, with 68.9 + 21.1 = 90.
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 17.498
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 17.498
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 68.9

                        SupCoolobject(SupCool_count).pcurve.data5(2) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 70.9

                        SupCoolobject(SupCool_count).pcurve.data5(3) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(4) = 95

                        SupCoolobject(SupCool_count).pcurve.data2(4) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 73.9

                        SupCoolobject(SupCool_count).pcurve.data5(4) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(5) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(5) = 76.9

                        SupCoolobject(SupCool_count).pcurve.data5(5) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(6) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 17.5

                        SupCoolobject(SupCool_count).pcurve.data3(6) = 78.9
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(7) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 17.5

                        SupCoolobject(SupCool_count).pcurve.data3(7) = 81.9
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(8) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 17.5

                        SupCoolobject(SupCool_count).pcurve.data3(8) = 82.9
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(9) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 17.5

                        SupCoolobject(SupCool_count).pcurve.data4(9) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(9) = 83.9
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(10) = 106

                        SupCoolobject(SupCool_count).pcurve.data2(10) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 84.9

                        SupCoolobject(SupCool_count).pcurve.data5(10) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(11) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 17.5

                        SupCoolobject(SupCool_count).pcurve.data4(11) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 86.9
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 21.1
                        SupCoolobject(SupCool_count).pcurve.data1(12) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 17.5

                        SupCoolobject(SupCool_count).pcurve.data4(12) = 17.5
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 88.9
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 21.1

                    End If

                    ' This clears atu and hru for rows 0 to num - 1.
                    For k = 0 To SupCoolobject(SupCool_count).pcurve.num - 1

                        SupCoolobject(SupCool_count).pcurve.atu(k) = 0
                        If SupCoolobject(SupCool_count).pcurve.method = 0 Then SupCoolobject(SupCool_count).pcurve.hru(k) = 0
                        ' method was set to 0 at the top of this block, so of these three checks
                        ' only the hru one matches here.
                        If SupCoolobject(SupCool_count).pcurve.method = 1 Then SupCoolobject(SupCool_count).pcurve.stu(k) = 0
                        If SupCoolobject(SupCool_count).pcurve.method = 2 Then SupCoolobject(SupCool_count).pcurve.tdu(k) = 0
                    Next

                End If
                If SupCoolobject(SupCool_count).model = 1 Then  ' for carrier model type M

                    ' num is set to 17 here and set to 17 again in the freq 0 branch below. Only
                    ' the other branch lowers it.
                    SupCoolobject(SupCool_count).pcurve.num = 17
                    SupCoolobject(SupCool_count).pcurve.method = 0

                    SupCoolobject(SupCool_count).pcurve.tstat = 85
                    SupCoolobject(SupCool_count).pcurve.tstatu = 0
                    SupCoolobject(SupCool_count).pcurve.retu = 0

                    SupCoolobject(SupCool_count).pcurve.tempu = 0
                    SupCoolobject(SupCool_count).pcurve.dropu = 0
                    SupCoolobject(SupCool_count).pcurve.heatu = 0

                    ReDim SupCoolobject(SupCool_count).pcurve.data1(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.data2(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.data3(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.data4(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.data5(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.atu(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.hru(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.stu(SupCoolobject(SupCool_count).pcurve.num)
                    ReDim SupCoolobject(SupCool_count).pcurve.tdu(SupCoolobject(SupCool_count).pcurve.num)


                    ' freq(0) is read here, with i still 0 from before the curve blocks. Any value
                    ' other than 0, including -1, takes the Else.
                    If SupCoolobject(SupCool_count).freq(i) = 0 Then

                        ' num stays at 17 here. data2 keeps rising until the 104 row and then
                        ' stays at 23.5.
                        SupCoolobject(SupCool_count).pcurve.num = 17
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' data2 starts at 14.2325, above the 13.9515 of model 0 at the same freq.
                        ' It keeps rising to 23.5 rather than capping at 17.5.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 14.2325
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 14.2325

                        SupCoolobject(SupCool_count).pcurve.data3(0) = 67.9
                        SupCoolobject(SupCool_count).pcurve.data5(0) = 17.1
                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 14.7256
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 14.7256

                        SupCoolobject(SupCool_count).pcurve.data3(1) = 68.3
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 17.7

                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90
                        ' data2 grows linearly at about 0.4931 per unit of data1: 14.7256 -
                        ' 14.2325 = 0.4931, and (16.698 - 14.7256) / 4 = 0.4931.
                        SupCoolobject(SupCool_count).pcurve.data2(2) = 16.698
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 16.698
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 69.9

                        SupCoolobject(SupCool_count).pcurve.data5(2) = 20.1
                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92
                        SupCoolobject(SupCool_count).pcurve.data2(3) = 17.6842
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 17.6842
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 70.7

                        SupCoolobject(SupCool_count).pcurve.data5(3) = 21.3
                        SupCoolobject(SupCool_count).pcurve.data1(4) = 93

                        SupCoolobject(SupCool_count).pcurve.data2(4) = 18.1773
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 18.1773
                        SupCoolobject(SupCool_count).pcurve.data3(4) = 71.1

                        SupCoolobject(SupCool_count).pcurve.data5(4) = 21.9
                        SupCoolobject(SupCool_count).pcurve.data1(5) = 95
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 19.1635
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 19.1635

                        SupCoolobject(SupCool_count).pcurve.data3(5) = 71.9
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 23.1
                        SupCoolobject(SupCool_count).pcurve.data1(6) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 20.6428
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 20.6428

                        SupCoolobject(SupCool_count).pcurve.data3(6) = 73.1
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 24.9
                        SupCoolobject(SupCool_count).pcurve.data1(7) = 100
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 21.629
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 21.629

                        SupCoolobject(SupCool_count).pcurve.data3(7) = 74
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 26
                        SupCoolobject(SupCool_count).pcurve.data1(8) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 23.1083
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 23.1083

                        SupCoolobject(SupCool_count).pcurve.data3(8) = 75.2
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 27.8
                        SupCoolobject(SupCool_count).pcurve.data1(9) = 104
                        ' Row 9 is the first row that holds 23.5, and every row from 9 through 16
                        ' holds it.
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data3(9) = 75.7
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 27.8
                        SupCoolobject(SupCool_count).pcurve.data1(10) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data4(10) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data3(10) = 76.7
                        ' From the 105 row to the 122 row, data3 and data5 match the make 0 model
                        ' 0 freq 0 table, for example 76.7 and 28.3 at 105 and 93.7 and 28.3 at
                        ' 122.
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(11) = 106

                        SupCoolobject(SupCool_count).pcurve.data2(11) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data3(11) = 77.7

                        SupCoolobject(SupCool_count).pcurve.data5(11) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(12) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data4(12) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data3(12) = 79.7
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(13) = 110

                        SupCoolobject(SupCool_count).pcurve.data2(13) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(13) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data3(13) = 81.7

                        SupCoolobject(SupCool_count).pcurve.data5(13) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(14) = 113
                        SupCoolobject(SupCool_count).pcurve.data2(14) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data4(14) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data3(14) = 84.7
                        SupCoolobject(SupCool_count).pcurve.data5(14) = 28.3

                        SupCoolobject(SupCool_count).pcurve.data1(15) = 116
                        SupCoolobject(SupCool_count).pcurve.data2(15) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(15) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data3(15) = 87.7

                        SupCoolobject(SupCool_count).pcurve.data5(15) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(16) = 122
                        SupCoolobject(SupCool_count).pcurve.data2(16) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data4(16) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data3(16) = 93.7
                        SupCoolobject(SupCool_count).pcurve.data5(16) = 28.3

                    Else
                        ' num is lowered to 13 after the arrays were sized for 17. The arrays
                        ' still hold 18 slots, and the loop below clears only rows 0 to 12.
                        SupCoolobject(SupCool_count).pcurve.num = 13
                        SupCoolobject(SupCool_count).pcurve.data1(0) = 85
                        ' data2 starts at 16.267 against 14.2325 at freq 0 and rises linearly at
                        ' 0.4822 per unit. Both 16.7492 - 16.267 and (18.678 - 16.7492) / 4 equal
                        ' 0.4822.
                        SupCoolobject(SupCool_count).pcurve.data2(0) = 16.267
                        SupCoolobject(SupCool_count).pcurve.data4(0) = 16.267
                        SupCoolobject(SupCool_count).pcurve.data3(0) = 65.4

                        SupCoolobject(SupCool_count).pcurve.data5(0) = 19.6
                        SupCoolobject(SupCool_count).pcurve.data1(1) = 86
                        SupCoolobject(SupCool_count).pcurve.data2(1) = 16.7492
                        SupCoolobject(SupCool_count).pcurve.data4(1) = 16.7492

                        SupCoolobject(SupCool_count).pcurve.data3(1) = 65.8
                        SupCoolobject(SupCool_count).pcurve.data5(1) = 20.2
                        SupCoolobject(SupCool_count).pcurve.data1(2) = 90

                        SupCoolobject(SupCool_count).pcurve.data2(2) = 18.678
                        SupCoolobject(SupCool_count).pcurve.data4(2) = 18.678
                        SupCoolobject(SupCool_count).pcurve.data3(2) = 67.5
                        SupCoolobject(SupCool_count).pcurve.data5(2) = 22.5
                        SupCoolobject(SupCool_count).pcurve.data1(3) = 92

                        SupCoolobject(SupCool_count).pcurve.data2(3) = 19.6424
                        SupCoolobject(SupCool_count).pcurve.data4(3) = 19.6424
                        SupCoolobject(SupCool_count).pcurve.data3(3) = 68.4

                        SupCoolobject(SupCool_count).pcurve.data5(3) = 23.6
                        SupCoolobject(SupCool_count).pcurve.data1(4) = 95
                        ' data3 + data5 = data1 holds in every row of this table, for example 69.6
                        ' + 25.4 = 95 and 81.7 + 28.3 = 110.
                        SupCoolobject(SupCool_count).pcurve.data2(4) = 21.089
                        SupCoolobject(SupCool_count).pcurve.data4(4) = 21.089

                        SupCoolobject(SupCool_count).pcurve.data3(4) = 69.6
                        SupCoolobject(SupCool_count).pcurve.data5(4) = 25.4
                        SupCoolobject(SupCool_count).pcurve.data1(5) = 98
                        SupCoolobject(SupCool_count).pcurve.data2(5) = 22.5356
                        SupCoolobject(SupCool_count).pcurve.data4(5) = 22.5356

                        SupCoolobject(SupCool_count).pcurve.data3(5) = 70.9
                        SupCoolobject(SupCool_count).pcurve.data5(5) = 27.1
                        SupCoolobject(SupCool_count).pcurve.data1(6) = 100
                        ' From the 100 row on, data2 stays at 23.5 and data5 at 28.3.
                        SupCoolobject(SupCool_count).pcurve.data2(6) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(6) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data3(6) = 71.7
                        ' From the 100 row on, data3 and data5 match the make 0 model 0 table at
                        ' the same freq, for example 71.7 and 28.3 at 100, and 81.7 and 28.3 at
                        ' 110.
                        SupCoolobject(SupCool_count).pcurve.data5(6) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(7) = 103
                        SupCoolobject(SupCool_count).pcurve.data2(7) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(7) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data3(7) = 74.7
                        SupCoolobject(SupCool_count).pcurve.data5(7) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(8) = 104
                        SupCoolobject(SupCool_count).pcurve.data2(8) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(8) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data3(8) = 75.7
                        SupCoolobject(SupCool_count).pcurve.data5(8) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(9) = 105
                        SupCoolobject(SupCool_count).pcurve.data2(9) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(9) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data3(9) = 76.7
                        SupCoolobject(SupCool_count).pcurve.data5(9) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(10) = 106
                        SupCoolobject(SupCool_count).pcurve.data2(10) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(10) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data3(10) = 77.7
                        SupCoolobject(SupCool_count).pcurve.data5(10) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(11) = 108
                        SupCoolobject(SupCool_count).pcurve.data2(11) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(11) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data3(11) = 79.7
                        SupCoolobject(SupCool_count).pcurve.data5(11) = 28.3
                        SupCoolobject(SupCool_count).pcurve.data1(12) = 110
                        SupCoolobject(SupCool_count).pcurve.data2(12) = 23.5
                        SupCoolobject(SupCool_count).pcurve.data4(12) = 23.5

                        SupCoolobject(SupCool_count).pcurve.data3(12) = 81.7
                        SupCoolobject(SupCool_count).pcurve.data5(12) = 28.3
                    End If

                    ' The row count here is 13 or 17, depending on which freq branch ran.
                    For k = 0 To SupCoolobject(SupCool_count).pcurve.num - 1

                        SupCoolobject(SupCool_count).pcurve.atu(k) = 0
                        If SupCoolobject(SupCool_count).pcurve.method = 0 Then SupCoolobject(SupCool_count).pcurve.hru(k) = 0
                        If SupCoolobject(SupCool_count).pcurve.method = 1 Then SupCoolobject(SupCool_count).pcurve.stu(k) = 0
                        If SupCoolobject(SupCool_count).pcurve.method = 2 Then SupCoolobject(SupCool_count).pcurve.tdu(k) = 0
                    Next
                End If
            End If   'end of for carrier pump
        End If    'end of for all pump groups

        ' The line list of the XDO part is reset to a single empty slot for make 0 with model 0 or
        ' 1, and for make 2. Make 1 keeps its existing line list.
        If SupCoolobject(SupCool_count).make = SupCoolList.XDV Then

            ' A make 0 unit with any other model keeps its line list unchanged, the same as make
            ' 1.
            If SupCoolobject(SupCool_count).model = 0 Or SupCoolobject(SupCool_count).model = 1 Then

                ' ReDim (0) gives one slot, which is then set to Nothing explicitly.
                ReDim SupCoolobject(SupCool_count).XDO.lineobject(0)
                SupCoolobject(SupCool_count).XDO.lineobject(0) = Nothing
            End If

        Else
            ' Make 2 is matched by the literal 2, not by a SupCoolList member. Any make other than
            ' 0 or 2, including -1, leaves XDO.lineobject as it was.
            If SupCoolobject(SupCool_count).make = 2 Then
                ReDim SupCoolobject(SupCool_count).XDO.lineobject(0)
                SupCoolobject(SupCool_count).XDO.lineobject(0) = Nothing

            End If
        End If



        ' The XDV, XDO and Diff parts all get their positions on every update, whatever the make.
        ' Only the part that belongs to the make is used for the footprint below.
        SupCoolobject(SupCool_count).XDV.loc = createXDVLoc.SelectedIndex
        ' stacked is passed unchanged to createSupCoolObject. loc is stored and not read again in
        ' this method.
        SupCoolobject(SupCool_count).XDV.stacked = createXDVstacked.Checked
        ' This converts the clicked screen point to plan coordinates, with the screen y becoming
        ' the plan z. For example, org_x = 340, Origin_x = 100 and convertGraphLength = 20 give sx
        ' = 12.
        SupCoolobject(SupCool_count).XDV.sx = (org_x - Origin_x) / convertGraphLength
        ' Another example: org_y = 260, Origin_y = 60 and convertGraphLength = 20 give sz = 10.
        ' Because the division is in Double, a convertGraphLength of 0 yields infinity or NaN
        ' rather than an exception.
        SupCoolobject(SupCool_count).XDV.sz = (org_y - Origin_y) / convertGraphLength
        ' The height comes from the text box, not from the click, and goes through CDbl, so empty
        ' text throws here.
        SupCoolobject(SupCool_count).XDV.sy = CDbl(createXDVStartY.Text)
        ' The unit selectors are stored beside sx, sy and sz, but the footprint blocks below pass
        ' unit index 0 with sx and sz, not these selectors.
        SupCoolobject(SupCool_count).XDV.sxunit = createXDVStartXunit.SelectedIndex
        SupCoolobject(SupCool_count).XDV.syunit = createXDVStartYunit.SelectedIndex
        SupCoolobject(SupCool_count).XDV.szunit = createXDVStartZunit.SelectedIndex


        ' These locals start at 0. When make and model match none of the blocks below, they stay 0
        ' and the drawing call gets a zero-size footprint at 0, 0.
        Dim xs As Double
        ' ys is the screen y of the footprint and is derived from sz. sy, the typed height, plays
        ' no part in the footprint.
        Dim ys As Double
        ' lenNDL and widNDL are the footprint sides, each a returntofeetindex result multiplied by
        ' convertGraphLength, so they use the same scale as xs and ys.
        Dim lenNDL As Double
        Dim widNDL As Double
        ' The footprint block for each make has to come after the position of its own part is
        ' written, because it reads sx and sz back. Make 0 uses XDV, make 1 uses XDO and make 2
        ' uses Diff.
        If SupCoolobject(SupCool_count).make = SupCoolList.XDV Then


            ' A make 0 model outside 0 and 1 skips this block and leaves xs, ys, lenNDL and widNDL
            ' at 0.
            If SupCoolobject(SupCool_count).model = 0 Or SupCoolobject(SupCool_count).model = 1 Then
                ' This converts the plan coordinate back to screen space using the same Origin and
                ' convertGraphLength, passing unit index 0.
                xs = returntofeetindex(SupCoolobject(SupCool_count).XDV.sx, 0) * convertGraphLength + Origin_x
                ' xs and ys are rebuilt from the stored sx and sz, not taken from org_x and org_y
                ' directly, so the drawn footprint follows the stored position and its conversion.
                ys = returntofeetindex(SupCoolobject(SupCool_count).XDV.sz, 0) * convertGraphLength + Origin_y

                ' A make 0 footprint is 2 by 3.25 in unit index 0. Any align other than 0 swaps
                ' length and width.
                If SupCoolobject(SupCool_count).align = 0 Then
                    lenNDL = returntofeetindex(2, 0) * convertGraphLength
                    widNDL = returntofeetindex(3.25, 0) * convertGraphLength
                Else
                    lenNDL = returntofeetindex(3.25, 0) * convertGraphLength
                    widNDL = returntofeetindex(2, 0) * convertGraphLength
                End If

            End If
        End If

        ' XDO gets the same sx and sz as XDV, from the same click, so all three parts share one
        ' plan position. These lines come after the make 0 footprint block, which reads only XDV.
        SupCoolobject(SupCool_count).XDO.sx = (org_x - Origin_x) / convertGraphLength
        SupCoolobject(SupCool_count).XDO.sz = (org_y - Origin_y) / convertGraphLength
        ' This CDbl runs for every make. For make 0 the footprint is already worked out by this
        ' point, but a throw here still stops the method before the drawing call.
        SupCoolobject(SupCool_count).XDO.sy = CDbl(createXDOStartY.Text)
        SupCoolobject(SupCool_count).XDO.sxunit = createXDOStartXunit.SelectedIndex
        SupCoolobject(SupCool_count).XDO.syunit = createXDOStartYunit.SelectedIndex
        SupCoolobject(SupCool_count).XDO.szunit = createXDOStartZunit.SelectedIndex


        If SupCoolobject(SupCool_count).make = SupCoolList.XDO Then

            ' As with make 0, a make 1 model outside 0 and 1 leaves the footprint at zero.
            If SupCoolobject(SupCool_count).model = 0 Or SupCoolobject(SupCool_count).model = 1 Then
                xs = returntofeetindex(SupCoolobject(SupCool_count).XDO.sx, 0) * convertGraphLength + Origin_x
                ys = returntofeetindex(SupCoolobject(SupCool_count).XDO.sz, 0) * convertGraphLength + Origin_y

                ' A make 1 footprint is 2 by 6 in unit index 0. Any align other than 0 swaps the
                ' two sides.
                If SupCoolobject(SupCool_count).align = 0 Then
                    lenNDL = returntofeetindex(2, 0) * convertGraphLength
                    widNDL = returntofeetindex(6, 0) * convertGraphLength
                Else
                    lenNDL = returntofeetindex(6, 0) * convertGraphLength
                    widNDL = returntofeetindex(2, 0) * convertGraphLength
                End If


            End If
        End If

        SupCoolobject(SupCool_count).Diff.sx = (org_x - Origin_x) / convertGraphLength
        SupCoolobject(SupCool_count).Diff.sz = (org_y - Origin_y) / convertGraphLength
        ' The Diff height goes through CDbl for every make, like the XDV and XDO heights, so each
        ' of the three height boxes must hold a number.
        SupCoolobject(SupCool_count).Diff.sy = CDbl(createDiffStartY.Text)
        SupCoolobject(SupCool_count).Diff.sxunit = createDiffStartXunit.SelectedIndex
        SupCoolobject(SupCool_count).Diff.syunit = createDiffStartYunit.SelectedIndex
        SupCoolobject(SupCool_count).Diff.szunit = createDiffStartZunit.SelectedIndex

        ' The Diff size is read and stored for every make, so empty or non-numeric text throws
        ' here even when the make does not use it. Only make 2 reads it back below.
        SupCoolobject(SupCool_count).Diff.len = CDbl(createDiffLen.Text)
        SupCoolobject(SupCool_count).Diff.wid = CDbl(createDiffWid.Text)
        ' hgh and its unit are stored, but the footprint below reads only len and wid.
        SupCoolobject(SupCool_count).Diff.hgh = CDbl(createDiffHgh.Text)
        SupCoolobject(SupCool_count).Diff.lenunit = createDiffLenunit.SelectedIndex
        SupCoolobject(SupCool_count).Diff.widunit = createDiffWidunit.SelectedIndex
        SupCoolobject(SupCool_count).Diff.hghunit = createDiffHghunit.SelectedIndex

        ' For make 2 the footprint comes from the Diff size the user typed. Each side is converted
        ' with its own unit selector, unlike the fixed sizes above, which pass unit index 0. make
        ' 2 does not reset the flow rate or the curve, so the typed flow rate and the LoadCurve1
        ' copy stay.
        If SupCoolobject(SupCool_count).make = 2 Then

            ' The Diff position is read back with unit index 0, like the other parts, while its
            ' two sides below are converted with their own unit selectors.
            xs = returntofeetindex(SupCoolobject(SupCool_count).Diff.sx, 0) * convertGraphLength + Origin_x
            ys = returntofeetindex(SupCoolobject(SupCool_count).Diff.sz, 0) * convertGraphLength + Origin_y
            ' A len of 0 gives a zero-length footprint, and a negative len is passed to the
            ' drawing call unchanged. Nothing here checks the range.
            lenNDL = returntofeetindex(SupCoolobject(SupCool_count).Diff.len, SupCoolobject(SupCool_count).Diff.lenunit) * convertGraphLength
            widNDL = returntofeetindex(SupCoolobject(SupCool_count).Diff.wid, SupCoolobject(SupCool_count).Diff.widunit) * convertGraphLength
        End If

        ' The colour is taken from the colour button's BackColor, not from a picker value.
        SupCoolobject(SupCool_count).color = createSupColor.BackColor
        ' flag is set to True only here, after all parsing has succeeded. An exception further up
        ' leaves flag at whatever value it had before.
        SupCoolobject(SupCool_count).flag = True
        ' inds is stored and also passed to the drawing call as an argument of its own.
        SupCoolobject(SupCool_count).inds = createSupInds.Checked

        SupCoolobject(SupCool_count).flowdir = createSupFlowDir.SelectedIndex

        ' The status, fan and coilstatus arrays passed here are the ones resized above, with j + 1
        ' slots each. SupCool_count is passed so the drawn parts can be tied back to this slot.
        ' This call has to come after every field above is set.
        createSupCoolObject(xs, ys, lenNDL, widNDL, SupCoolobject(SupCool_count).num, SupCoolobject(SupCool_count).color, SupCoolobject(SupCool_count).name, SupCool_count, SupCoolobject(SupCool_count).align, SupCoolobject(SupCool_count).flowdir, SupCoolobject(SupCool_count).make, SupCoolobject(SupCool_count).model, SupCoolobject(SupCool_count).status, SupCoolobject(SupCool_count).XDV.stacked, SupCoolobject(SupCool_count).fan, SupCoolobject(SupCool_count).inds, SupCoolobject(SupCool_count).coilstatus)

    End Sub


#End Region ' END OF CREATE SUP COOl ===================================================================================
#End Region 'Entrance functions

End Class
