' Reads cooling-unit and rack records from the plain text of a RichTextBox, one value per line,
' for a set of saved-file version numbers. SaveSupCool writes its result into the form's
' SupCoolobject entry at an index the caller gives. ValidateRack parses a rack record into a local
' array that is thrown away, only to check that the record's line count matches the layout for
' that version. Both methods turn the text into ASCII bytes, read it with a StreamReader, and
' parse numbers with a fixed '.' decimal separator. Each read consumes exactly one line, so the
' order of reads is the record layout, and any exception ends in a message box and a False result.
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Text
Imports System.Globalization
Imports PriroLio.GraphicObjects.Layer
Imports System.Runtime.Serialization.Formatters.Soap
Imports Welvoro.RSFLib
Imports Welvoro.Comm.Reportico
Imports Welvoro.Comm.Reportico.Arguments
Imports System.Data
Imports System.Data.SqlClient
Imports PriroLio.GraphicObjects

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "COOLINGUNIT"

    ''' <summary>
    ''' Parses one cooling-unit record from rtbTemp into SupCoolobject(CntSupCool), replacing its
    ''' fields and resizing its arrays, so that slot must already exist. Returns True after a full
    ''' read for a listed version. Returns False for any other version, or when a line fails to
    ''' parse or convert.
    ''' </summary>
    Public Function SaveSupCool(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double, ByVal CntSupCool As Integer) As Boolean
        Dim NumberFormat As NumberFormatInfo = New NumberFormatInfo()
        ' A fixed '.' separator makes a value such as "2.5" parse as 2.5 whatever the machine's
        ' culture is.
        NumberFormat.NumberDecimalSeparator = "."
        Try
            Dim iIndexNo, intobj As Integer
            Dim bufferreadname As String
            Dim mystreamencoding As New ASCIIEncoding()
            ' ASCIIEncoding turns non-ASCII characters into '?' bytes, so any text value read back
            ' carries that replacement.
            Dim mystreambyte As [Byte]() = mystreamencoding.GetBytes(rtbTemp.Text)
            Dim mystreammemory As New MemoryStream(mystreambyte)
            Dim mystreamreader As New StreamReader(mystreammemory)
            ' Only these exact version numbers are read. Any other value skips the body and
            ' reaches the final Return False with the slot untouched.
            If ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                intobj = CntSupCool
                ' Cleared so that no graphic objects from an earlier record stay attached to this
                ' slot.
                SupCoolobject(intobj).arrowobject = Nothing
                SupCoolobject(intobj).lnobject = Nothing

                bufferreadname = mystreamreader.ReadLine
                SupCoolobject(intobj).name = bufferreadname
                ' num is the unit count. It sizes every per-unit array below and sets how many
                ' unit blocks the loop reads.
                SupCoolobject(intobj).num = mystreamreader.ReadLine

                SupCoolobject(intobj).make = mystreamreader.ReadLine
                SupCoolobject(intobj).model = mystreamreader.ReadLine

                ' For files at 2.02 or below, an XDV record with model 1 is remapped to make 1 and
                ' model 0 before the make-specific fields are read. The branch below therefore
                ' follows the remapped make.
                If ver_num <= 2.02 Then
                    If SupCoolobject(intobj).make = SupCoolList.XDV Then
                        If SupCoolobject(intobj).model = 1 Then
                            Const m1 As Integer = 1
                            Const m2 As Integer = 0
                            SupCoolobject(intobj).make = m1
                            SupCoolobject(intobj).model = m2
                        End If
                    End If
                End If

                SupCoolobject(intobj).align = mystreamreader.ReadLine()
                SupCoolobject(intobj).flowdir = mystreamreader.ReadLine()
                ' An upper bound of num - 1 gives exactly num elements; for example, num 3 gives
                ' indices 0 to 2.
                ReDim SupCoolobject(intobj).lineobject(SupCoolobject(intobj).num - 1)
                ' The make chooses which block of dimension lines follows. XDV reads x, y, z,
                ' while XDO and the default branch read x, z, y, so each branch's order must match
                ' the stream and must not be made uniform.
                If SupCoolobject(intobj).make = SupCoolList.XDV Then
                    SupCoolobject(intobj).XDV.sx = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                    SupCoolobject(intobj).XDV.sy = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                    SupCoolobject(intobj).XDV.sz = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                    SupCoolobject(intobj).XDV.sxunit = mystreamreader.ReadLine()
                    SupCoolobject(intobj).XDV.syunit = mystreamreader.ReadLine()
                    SupCoolobject(intobj).XDV.szunit = mystreamreader.ReadLine()
                    SupCoolobject(intobj).XDV.stacked = mystreamreader.ReadLine()
                Else
                    If SupCoolobject(intobj).make = SupCoolList.XDO Then
                        ' Four line-object slots, indices 0 to 3.
                        ReDim SupCoolobject(intobj).XDO.lineobject(3)
                        SupCoolobject(intobj).XDO.sx = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).XDO.sz = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).XDO.sy = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).XDO.sxunit = mystreamreader.ReadLine
                        SupCoolobject(intobj).XDO.szunit = mystreamreader.ReadLine
                        SupCoolobject(intobj).XDO.syunit = mystreamreader.ReadLine
                        SupCoolobject(intobj).XDO.freq = mystreamreader.ReadLine
                    Else
                        SupCoolobject(intobj).Diff.sx = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).Diff.sz = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).Diff.sy = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).Diff.sxunit = mystreamreader.ReadLine
                        SupCoolobject(intobj).Diff.szunit = mystreamreader.ReadLine
                        SupCoolobject(intobj).Diff.syunit = mystreamreader.ReadLine
                        ' Besides position, the default branch carries length, width and height,
                        ' followed by one unit line for each.
                        SupCoolobject(intobj).Diff.len = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).Diff.wid = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).Diff.hgh = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).Diff.lenunit = mystreamreader.ReadLine
                        SupCoolobject(intobj).Diff.widunit = mystreamreader.ReadLine
                        SupCoolobject(intobj).Diff.hghunit = mystreamreader.ReadLine
                    End If
                End If

                ' The colour line holds an ARGB integer and is converted implicitly from the
                ' string.
                SupCoolobject(intobj).color = Color.FromArgb(mystreamreader.ReadLine())
                ' flowdir was already read above. This second read consumes its own line, and its
                ' value replaces the earlier one.
                SupCoolobject(intobj).flowdir = mystreamreader.ReadLine()

                SupCoolobject(intobj).inds = mystreamreader.ReadLine()

                ' coolSpec chooses which performance lines each unit carries in the loop: 0
                ' capacity, 1 temperature drop, 2 a curve, 3 supply temperature.
                SupCoolobject(intobj).coolSpec = mystreamreader.ReadLine()

                ' These arrays get upper bound num, one more element than the loop fills. For
                ' example, num 2 gives indices 0 to 2, and index 2 keeps its default value.
                ReDim SupCoolobject(intobj).flowRate(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).flowRateUnit(SupCoolobject(intobj).num)

                ReDim SupCoolobject(intobj).coolCap(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).coolCapUnit(SupCoolobject(intobj).num)

                ReDim SupCoolobject(intobj).tempDrop(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).tempDropUnit(SupCoolobject(intobj).num)

                ReDim SupCoolobject(intobj).supTemp(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).supTempUnit(SupCoolobject(intobj).num)

                ReDim SupCoolobject(intobj).status(SupCoolobject(intobj).num)

                ReDim SupCoolobject(intobj).coilstatus(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).fanstatus(SupCoolobject(intobj).num)

                ReDim SupCoolobject(intobj).statObject(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).cross_statobject(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).cross_coilobject(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).coilObject(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).fan1object(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).fan2object(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).fan3object(SupCoolobject(intobj).num)

                ReDim SupCoolobject(intobj).fan(SupCoolobject(intobj).num)
                ReDim SupCoolobject(intobj).freq(SupCoolobject(intobj).num)

                For iIndexNo = 0 To SupCoolobject(intobj).num - 1
                    SupCoolobject(intobj).status(iIndexNo) = mystreamreader.ReadLine()
                    ' Versions 1.009 and 1.113 store only one status line per unit. For them, fan
                    ' status copies that value and coil status is set True. The other listed
                    ' versions store fan and coil status as two further lines.
                    If ver_num = 1.114 Or ver_num = 2 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                        SupCoolobject(intobj).fanstatus(iIndexNo) = mystreamreader.ReadLine()
                        SupCoolobject(intobj).coilstatus(iIndexNo) = mystreamreader.ReadLine()
                    Else
                        SupCoolobject(intobj).fanstatus(iIndexNo) = SupCoolobject(intobj).status(iIndexNo)
                        SupCoolobject(intobj).coilstatus(iIndexNo) = True
                    End If

                    SupCoolobject(intobj).flowRate(iIndexNo) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                    SupCoolobject(intobj).flowRateUnit(iIndexNo) = mystreamreader.ReadLine()
                    SupCoolobject(intobj).fan(iIndexNo) = mystreamreader.ReadLine()
                    SupCoolobject(intobj).freq(iIndexNo) = mystreamreader.ReadLine()

                    ' Per-unit graphic references are reset, so later code sees no objects for
                    ' this unit until they are created again.
                    SupCoolobject(intobj).statObject(iIndexNo) = Nothing
                    SupCoolobject(intobj).cross_coilobject(iIndexNo) = Nothing
                    SupCoolobject(intobj).cross_statobject(iIndexNo) = Nothing
                    SupCoolobject(intobj).coilObject(iIndexNo) = Nothing
                    SupCoolobject(intobj).fan1object(iIndexNo) = Nothing
                    SupCoolobject(intobj).fan2object(iIndexNo) = Nothing
                    SupCoolobject(intobj).fan3object(iIndexNo) = Nothing

                    ' At most one of the four coolSpec blocks runs per unit. A coolSpec outside 0
                    ' to 3 reads no spec lines, so the next read lands on the following unit's
                    ' status line.
                    If SupCoolobject(intobj).coolSpec = 0 Then
                        SupCoolobject(intobj).coolCap(iIndexNo) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).coolCapUnit(iIndexNo) = mystreamreader.ReadLine
                    End If
                    If SupCoolobject(intobj).coolSpec = 1 Then
                        SupCoolobject(intobj).tempDrop(iIndexNo) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).tempDropUnit(iIndexNo) = mystreamreader.ReadLine
                    End If
                    If SupCoolobject(intobj).coolSpec = 2 Then
                        ' pcurve is one structure, not a per-unit array. With several units, each
                        ' iteration reads a full curve, and only the last one read is kept.
                        SupCoolobject(intobj).pcurve.flowRate = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).pcurve.flowRateUnit = mystreamreader.ReadLine
                        SupCoolobject(intobj).pcurve.method = mystreamreader.ReadLine
                        SupCoolobject(intobj).pcurve.num = mystreamreader.ReadLine
                        SupCoolobject(intobj).pcurve.tstat = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).pcurve.tstatu = mystreamreader.ReadLine
                        SupCoolobject(intobj).pcurve.retu = mystreamreader.ReadLine
                        SupCoolobject(intobj).pcurve.tempu = mystreamreader.ReadLine
                        SupCoolobject(intobj).pcurve.dropu = mystreamreader.ReadLine
                        SupCoolobject(intobj).pcurve.heatu = mystreamreader.ReadLine
                        ' The curve arrays get upper bound pcurve.num, and the loop fills indices
                        ' 0 to pcurve.num - 1.
                        ReDim SupCoolobject(intobj).pcurve.data1(SupCoolobject(intobj).pcurve.num)
                        ReDim SupCoolobject(intobj).pcurve.data2(SupCoolobject(intobj).pcurve.num)
                        ReDim SupCoolobject(intobj).pcurve.data3(SupCoolobject(intobj).pcurve.num)
                        ReDim SupCoolobject(intobj).pcurve.data4(SupCoolobject(intobj).pcurve.num)
                        ReDim SupCoolobject(intobj).pcurve.data5(SupCoolobject(intobj).pcurve.num)

                        ReDim SupCoolobject(intobj).pcurve.atu(SupCoolobject(intobj).pcurve.num)
                        ReDim SupCoolobject(intobj).pcurve.hru(SupCoolobject(intobj).pcurve.num)
                        ReDim SupCoolobject(intobj).pcurve.stu(SupCoolobject(intobj).pcurve.num)
                        ReDim SupCoolobject(intobj).pcurve.tdu(SupCoolobject(intobj).pcurve.num)

                        For methodnumber As Integer = 0 To SupCoolobject(intobj).pcurve.num - 1
                            SupCoolobject(intobj).pcurve.data1(methodnumber) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                            SupCoolobject(intobj).pcurve.data2(methodnumber) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                            SupCoolobject(intobj).pcurve.data3(methodnumber) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                            SupCoolobject(intobj).pcurve.data4(methodnumber) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                            SupCoolobject(intobj).pcurve.data5(methodnumber) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)

                            ' Each curve point has five numbers and an atu line. It then has one
                            ' unit line chosen by method: 0 gives hru, 1 gives stu, 2 gives tdu,
                            ' and any other method reads none.
                            SupCoolobject(intobj).pcurve.atu(methodnumber) = mystreamreader.ReadLine
                            If SupCoolobject(intobj).pcurve.method = 0 Then
                                SupCoolobject(intobj).pcurve.hru(methodnumber) = mystreamreader.ReadLine
                            End If
                            If SupCoolobject(intobj).pcurve.method = 1 Then
                                SupCoolobject(intobj).pcurve.stu(methodnumber) = mystreamreader.ReadLine
                            End If
                            If SupCoolobject(intobj).pcurve.method = 2 Then
                                SupCoolobject(intobj).pcurve.tdu(methodnumber) = mystreamreader.ReadLine
                            End If

                        Next methodnumber
                    End If
                    If SupCoolobject(intobj).coolSpec = 3 Then
                        SupCoolobject(intobj).supTemp(iIndexNo) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        SupCoolobject(intobj).supTempUnit(iIndexNo) = mystreamreader.ReadLine
                    End If
                Next iIndexNo

                ' flag and visibility close the record after all units. A unit count that
                ' disagrees with the stream shifts which lines land here.
                SupCoolobject(intobj).flag = mystreamreader.ReadLine
                SupCoolobject(intobj).visibility = mystreamreader.ReadLine

                mystreamreader.Close()
                mystreammemory.Close()
                mystreammemory.Dispose()
                Return True
            End If
        Catch ex As Exception
            ' Any parse, conversion or index failure ends here, and the slot may be left partly
            ' filled.
            MsgBox("Error is in SaveSupCool")
            Return False
        End Try
        ' Reached only when ver_num is not one of the listed versions.
        Return False
    End Function

    ''' <summary>
    ''' Checks that rtbTemp holds one rack record laid out as this version expects. It appends three
    ''' sentinel lines, parses the record into a local array, and returns True only if the three
    ''' lines after the record are exactly the sentinels. The parsed rack is discarded, and rtbTemp
    ''' keeps the appended lines after the call.
    ''' </summary>
    Public Function ValidateRack(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double) As Boolean
        Dim NumberFormat As NumberFormatInfo = New NumberFormatInfo()
        NumberFormat.NumberDecimalSeparator = "."
        Try
            Dim iIndexNo As Integer
            Dim objunit As Integer
            Dim validString As String

            ' The sentinels "Validate", "True" and "320" are appended as text, with the Boolean
            ' and the number converted to strings. They begin on a new line only if the existing
            ' text already ends with a line break.
            rtbTemp.AppendText("Validate")
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(True)
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(320)
            rtbTemp.AppendText(vbNewLine)

            Dim mystreamencoding As New ASCIIEncoding()
            Dim mystreambyte As [Byte]() = mystreamencoding.GetBytes(rtbTemp.Text)
            Dim mystreammemory As New MemoryStream(mystreambyte)
            Dim mystreamreader As New StreamReader(mystreammemory)

            ' A two-element local array. Only index 0 is filled, and nothing is stored outside
            ' this method.
            Dim Rack(1) As Rack
            Dim cableindex As Integer

            ReDim Rack(1)

            objunit = 0

            Rack(objunit).name = mystreamreader.ReadLine
            Rack(objunit).cable.num = mystreamreader.ReadLine

            ' Cable details beyond name and airflow exist only after 2.11. Older records default
            ' to indCable False and to lcu and wcu of 1.
            If ver_num > 2.11 Then
                Rack(objunit).cable.indCable = mystreamreader.ReadLine
                Rack(objunit).cable.lcu = mystreamreader.ReadLine
                Rack(objunit).cable.wcu = mystreamreader.ReadLine
            Else
                Rack(objunit).cable.indCable = False
                Rack(objunit).cable.lcu = 1
                Rack(objunit).cable.wcu = 1
            End If

            ' The cable arrays get upper bound cable.num, and the loop fills indices 0 to
            ' cable.num - 1.
            ReDim Rack(objunit).cable.cable(Rack(objunit).cable.num)
            ReDim Rack(objunit).cable.perflow(Rack(objunit).cable.num)
            ReDim Rack(objunit).cable.lofcab(Rack(objunit).cable.num)
            ReDim Rack(objunit).cable.wofcab(Rack(objunit).cable.num)
            ReDim Rack(objunit).cableGraphicObject(Rack(objunit).cable.num)
            For cableindex = 0 To Rack(objunit).cable.num - 1
                Rack(objunit).cable.cable(cableindex) = mystreamreader.ReadLine
                Rack(objunit).cable.perflow(cableindex) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                Rack(objunit).cableGraphicObject(cableindex) = Nothing
                If ver_num > 2.11 Then
                    Rack(objunit).cable.lofcab(cableindex) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                    Rack(objunit).cable.wofcab(cableindex) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                Else
                    ' For older files, each cable gets length and width 6 and perflow 20. The
                    ' perflow value replaces the line just read, but that line is still consumed.
                    Rack(objunit).cable.lofcab(cableindex) = 6
                    Rack(objunit).cable.wofcab(cableindex) = 6
                    Rack(objunit).cable.perflow(cableindex) = 20
                End If
            Next cableindex
            Rack(objunit).visibility = True

            Rack(objunit).xunit = mystreamreader.ReadLine
            Rack(objunit).zunit = mystreamreader.ReadLine
            Rack(objunit).lunit = mystreamreader.ReadLine
            Rack(objunit).wunit = mystreamreader.ReadLine
            Rack(objunit).hunit = mystreamreader.ReadLine

            Rack(objunit).xPos = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)

            Rack(objunit).zPos = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)

            Rack(objunit).length = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)

            Rack(objunit).width = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)

            Rack(objunit).height = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
            ' The colour line holds an ARGB integer and is converted implicitly from the string.
            Rack(objunit).color = Color.FromArgb(mystreamreader.ReadLine())

            Rack(objunit).rackAlign = mystreamreader.ReadLine()
            Rack(objunit).num = mystreamreader.ReadLine()
            ' An upper bound of num - 1 gives lineObject exactly num elements.
            ReDim Rack(objunit).lineObject(Rack(objunit).num - 1)

            Rack(objunit).type = mystreamreader.ReadLine()
            Rack(objunit).flowDir = mystreamreader.ReadLine()
            Rack(objunit).inds = mystreamreader.ReadLine()

            ' Before 2.05 the make, model and VED lines are absent, so defaults are used: VED off,
            ' length 0 in the current length unit, make 1, model 0.
            If ver_num < 2.05 Then
                Rack(objunit).VED = False
                Rack(objunit).VEDLength = 0
                Rack(objunit).VEDLengthunit = UnitModule.ldUnit
                Rack(objunit).make = 1
                Rack(objunit).model = 0
            Else
                Rack(objunit).make = mystreamreader.ReadLine()
                Rack(objunit).model = mystreamreader.ReadLine()
                Rack(objunit).VED = mystreamreader.ReadLine()
                Rack(objunit).VEDLength = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)

                Rack(objunit).VEDLengthunit = mystreamreader.ReadLine()
                ' The listed versions from 2.06 on store three value/unit pairs. Version 2.05 and
                ' unlisted later versions read none. When make is 0 they get zero values with unit
                ' codes chosen by model: model 0 gives 5, 4, 4 and other models give 5, 1, 1.
                ' Other makes leave these fields unset.
                If ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                    Rack(objunit).hid = mystreamreader.ReadLine
                    Rack(objunit).hidU = mystreamreader.ReadLine
                    Rack(objunit).wid = mystreamreader.ReadLine
                    Rack(objunit).widU = mystreamreader.ReadLine
                    Rack(objunit).lid = mystreamreader.ReadLine
                    Rack(objunit).lidU = mystreamreader.ReadLine
                Else
                    If Rack(objunit).make = 0 Then
                        If Rack(objunit).model = 0 Then
                            Rack(objunit).hid = 0
                            Rack(objunit).hidU = 5
                            Rack(objunit).wid = 0
                            Rack(objunit).widU = 4
                            Rack(objunit).lid = 0
                            Rack(objunit).lidU = 4
                        Else
                            Rack(objunit).hid = 0
                            Rack(objunit).hidU = 5
                            Rack(objunit).wid = 0
                            Rack(objunit).widU = 1
                            Rack(objunit).lid = 0
                            Rack(objunit).lidU = 1
                        End If
                    End If
                End If
            End If
            ' These per-duct arrays get upper bound num, one more element than the loop below
            ' fills.
            ReDim Rack(objunit).flowRate(Rack(objunit).num)
            ReDim Rack(objunit).flowRateUnit(Rack(objunit).num)
            ReDim Rack(objunit).heatload(Rack(objunit).num)
            ReDim Rack(objunit).heatloadunit(Rack(objunit).num)
            ReDim Rack(objunit).tempRise(Rack(objunit).num)
            ReDim Rack(objunit).tempRiseunit(Rack(objunit).num)
            ReDim Rack(objunit).expectrise(Rack(objunit).num)
            ReDim Rack(objunit).expectriseunit(Rack(objunit).num)
            ReDim Rack(objunit).ductGraphicObject(Rack(objunit).num)
            ' thermalCond chooses each duct's extra lines: 0 gives heat load plus expected rise, 1
            ' gives temperature rise. Any other value reads only flow rate and its unit.
            Rack(objunit).thermalCond = mystreamreader.ReadLine()

            For iIndexNo = 0 To Rack(objunit).num - 1
                Rack(objunit).flowRate(iIndexNo) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                Rack(objunit).flowRateUnit(iIndexNo) = mystreamreader.ReadLine()
                Rack(objunit).ductGraphicObject(iIndexNo) = Nothing
                If Rack(objunit).thermalCond = 0 Then
                    Rack(objunit).heatload(iIndexNo) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                    Rack(objunit).heatloadunit(iIndexNo) = mystreamreader.ReadLine()
                    ' Expected-rise lines exist only after 2.03. Older records get 20 in
                    ' temperature unit code 0, passed through the absolute kelvin conversion into
                    ' the current temperature unit.
                    If ver_num > 2.03 Then
                        Rack(objunit).expectrise(iIndexNo) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                        Rack(objunit).expectriseunit(iIndexNo) = mystreamreader.ReadLine()
                    Else
                        Rack(objunit).expectrise(iIndexNo) = returntempusingUnitAbsolute(returntokelvinAbsolute(20, 0), UnitModule.tmUnit)
                        Rack(objunit).expectriseunit(iIndexNo) = UnitModule.tmUnit

                    End If
                End If
                If Rack(objunit).thermalCond = 1 Then
                    Rack(objunit).tempRise(iIndexNo) = Convert.ToDouble(mystreamreader.ReadLine(), NumberFormat)
                    Rack(objunit).tempRiseunit(iIndexNo) = mystreamreader.ReadLine()
                End If
            Next iIndexNo
            Rack(objunit).flag = mystreamreader.ReadLine()

            ' If the record used exactly its own lines, these three reads return the sentinels.
            ' Any shift moves validString off "Validate", or makes a conversion fail and land in
            ' the catch; either way the result is False.
            validString = mystreamreader.ReadLine()
            Dim visibleString As String = mystreamreader.ReadLine()
            ' Declared Integer, so the line is converted as it is read, and non-numeric text
            ' throws into the catch.
            Dim atuString As Integer = mystreamreader.ReadLine()
            mystreamreader.Close()
            mystreammemory.Close()
            mystreammemory.Dispose()
            ' And does not short-circuit. visibleString is converted to Boolean and atuString is
            ' compared with 320 even when validString has already failed.
            If validString = "Validate" And visibleString And atuString = 320 Then
                Return True

            Else
                Return False
            End If
        Catch ex As Exception
            ' Parse, conversion and index failures all end here with False. The sentinel lines
            ' stay appended to rtbTemp.
            MsgBox("Error is in ValidateRACK")
            Return False
        End Try
    End Function

#End Region


End Class
