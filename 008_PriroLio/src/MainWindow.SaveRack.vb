' Despite its name, SaveRack loads a rack description from the text of a RichTextBox into the
' rackObject entry at index CntRack, reading one value per line in a fixed order. The file-format
' version in ver_num decides which lines are present, and fields missing from older versions get
' fixed defaults. The order of ReadLine calls must match the layout exactly, because one skipped
' or extra read shifts every later field. On any exception it shows a message and returns False,
' and any fields assigned before the failure keep their new values.
Imports PriroLio.GraphicObjects
Imports System.Math

Imports System.IO
Imports System.Text

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Save & Load Rack"
    Public Function SaveRack(ByVal rtbTemp As RichTextBox, ByVal ver_num As Double, ByVal CntRack As Integer) As Boolean
        ' Parsing with "." as the decimal separator makes a value such as "2.5" read as 2.5 even
        ' when the current culture uses a comma.
        Dim nfi As New System.Globalization.NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        Try
            Dim x, CntRackTmp As Integer
            ' ASCIIEncoding turns any non-ASCII character in the text into "?" before parsing.
            Dim encoding As New ASCIIEncoding()
            Dim bytes() = encoding.GetBytes(rtbTemp.Text)
            Dim mStream As New MemoryStream(bytes)
            Dim rdr As New StreamReader(mStream)

            CntRackTmp = CntRack

            rackObject(CntRackTmp).name = rdr.ReadLine()
            ' The count arrives as a text line and is converted implicitly, so it must be an
            ' integer string.
            rackObject(CntRackTmp).cable.num = rdr.ReadLine

            ' Only versions above 2.11 store indCable, lcu and wcu; older layouts get False, 1 and
            ' 1 without consuming lines.
            If ver_num > 2.11 Then
                rackObject(CntRackTmp).cable.indCable = rdr.ReadLine
                rackObject(CntRackTmp).cable.lcu = rdr.ReadLine
                rackObject(CntRackTmp).cable.wcu = rdr.ReadLine
            Else
                rackObject(CntRackTmp).cable.indCable = False
                rackObject(CntRackTmp).cable.lcu = 1
                rackObject(CntRackTmp).cable.wcu = 1
            End If

            ' ReDim takes an upper bound, so num = 3 creates indices 0 to 3, while the loop below
            ' fills only 0 to 2.
            ReDim rackObject(CntRackTmp).cable.cable(rackObject(CntRackTmp).cable.num)
            ReDim rackObject(CntRackTmp).cable.perflow(rackObject(CntRackTmp).cable.num)
            ReDim rackObject(CntRackTmp).cable.lofcab(rackObject(CntRackTmp).cable.num)
            ReDim rackObject(CntRackTmp).cable.wofcab(rackObject(CntRackTmp).cable.num)
            ReDim rackObject(CntRackTmp).cableGraphicObject(rackObject(CntRackTmp).cable.num)
            For x = 0 To rackObject(CntRackTmp).cable.num - 1
                rackObject(CntRackTmp).cable.cable(x) = rdr.ReadLine()
                rackObject(CntRackTmp).cable.perflow(x) = Convert.ToDouble(rdr.ReadLine(), nfi)
                rackObject(CntRackTmp).cableGraphicObject(x) = Nothing

                ' Older layouts still have the perflow line consumed above, which keeps the stream
                ' aligned, but its value is then replaced by 20 and each cable's size defaults to
                ' 6 by 6.
                If ver_num > 2.11 Then
                    rackObject(CntRackTmp).cable.lofcab(x) = Convert.ToDouble(rdr.ReadLine(), nfi)
                    rackObject(CntRackTmp).cable.wofcab(x) = Convert.ToDouble(rdr.ReadLine(), nfi)
                Else
                    rackObject(CntRackTmp).cable.lofcab(x) = 6
                    rackObject(CntRackTmp).cable.wofcab(x) = 6
                    rackObject(CntRackTmp).cable.perflow(x) = 20
                End If

            Next
            rackObject(CntRackTmp).visibility = True

            rackObject(CntRackTmp).xunit = rdr.ReadLine()
            rackObject(CntRackTmp).zunit = rdr.ReadLine()
            rackObject(CntRackTmp).lunit = rdr.ReadLine()
            rackObject(CntRackTmp).wunit = rdr.ReadLine()
            rackObject(CntRackTmp).hunit = rdr.ReadLine()
            rackObject(CntRackTmp).xPos = Convert.ToDouble(rdr.ReadLine(), nfi)
            rackObject(CntRackTmp).zPos = Convert.ToDouble(rdr.ReadLine(), nfi)
            rackObject(CntRackTmp).length = Convert.ToDouble(rdr.ReadLine(), nfi)
            rackObject(CntRackTmp).width = Convert.ToDouble(rdr.ReadLine(), nfi)
            rackObject(CntRackTmp).height = Convert.ToDouble(rdr.ReadLine(), nfi)
            ' The color line holds a signed ARGB integer, which is rebuilt with Color.FromArgb.
            rackObject(CntRackTmp).color = Color.FromArgb(CInt(rdr.ReadLine()))
            rackObject(CntRackTmp).rackAlign = rdr.ReadLine()

            rackObject(CntRackTmp).num = rdr.ReadLine
            ' Unlike the per-inlet arrays below, lineObject gets exactly num elements (upper bound
            ' num - 1), and num = 0 gives an empty array.
            ReDim rackObject(CntRackTmp).lineObject(rackObject(CntRackTmp).num - 1)
            rackObject(CntRackTmp).type = rdr.ReadLine
            rackObject(CntRackTmp).flowDir = rdr.ReadLine
            rackObject(CntRackTmp).inds = rdr.ReadLine
            ' Versions below 2.05 have no make, model or VED lines, so VED is off with length 0 in
            ' ldUnit, and make is 1 with model 0.
            If ver_num < 2.05 Then
                rackObject(CntRackTmp).VED = False
                rackObject(CntRackTmp).VEDLength = 0.0
                rackObject(CntRackTmp).VEDLengthunit = ldUnit
                rackObject(CntRackTmp).make = 1
                rackObject(CntRackTmp).model = 0
            Else
                rackObject(CntRackTmp).make = rdr.ReadLine
                rackObject(CntRackTmp).model = rdr.ReadLine

                rackObject(CntRackTmp).VED = rdr.ReadLine
                rackObject(CntRackTmp).VEDLength = Convert.ToDouble(rdr.ReadLine(), nfi)
                rackObject(CntRackTmp).VEDLengthunit = rdr.ReadLine

                ' The hid, wid and lid lines exist only in these listed versions. Other versions
                ' from 2.05 on, such as 2.10 or 2.12, read nothing here.
                If ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                    rackObject(CntRackTmp).hid = Convert.ToDouble(rdr.ReadLine(), nfi)
                    rackObject(CntRackTmp).hidU = rdr.ReadLine

                    rackObject(CntRackTmp).wid = Convert.ToDouble(rdr.ReadLine(), nfi)
                    rackObject(CntRackTmp).widU = rdr.ReadLine

                    rackObject(CntRackTmp).lid = Convert.ToDouble(rdr.ReadLine(), nfi)
                    rackObject(CntRackTmp).lidU = rdr.ReadLine
                Else
                    ' Defaults are set only when make is 0, with unit codes chosen by model. For
                    ' any other make, these six fields keep whatever the entry already held.
                    If rackObject(CntRackTmp).make = 0 Then
                        If rackObject(CntRackTmp).model = 0 Then
                            rackObject(CntRackTmp).hid = 0
                            rackObject(CntRackTmp).hidU = 5

                            rackObject(CntRackTmp).wid = 0
                            rackObject(CntRackTmp).widU = 4

                            rackObject(CntRackTmp).lid = 0
                            rackObject(CntRackTmp).lidU = 4
                        Else
                            rackObject(CntRackTmp).hid = 0
                            rackObject(CntRackTmp).hidU = 5

                            rackObject(CntRackTmp).wid = 0
                            rackObject(CntRackTmp).widU = 1

                            rackObject(CntRackTmp).lid = 0
                            rackObject(CntRackTmp).lidU = 1
                        End If
                    End If
                End If
            End If


            ReDim rackObject(CntRackTmp).flowRate(rackObject(CntRackTmp).num)
            ReDim rackObject(CntRackTmp).flowRateUnit(rackObject(CntRackTmp).num)
            ReDim rackObject(CntRackTmp).heatload(rackObject(CntRackTmp).num)
            ReDim rackObject(CntRackTmp).heatloadunit(rackObject(CntRackTmp).num)
            ReDim rackObject(CntRackTmp).tempRise(rackObject(CntRackTmp).num)
            ReDim rackObject(CntRackTmp).tempRiseunit(rackObject(CntRackTmp).num)
            ReDim rackObject(CntRackTmp).expectrise(rackObject(CntRackTmp).num)
            ReDim rackObject(CntRackTmp).expectriseunit(rackObject(CntRackTmp).num)
            ReDim rackObject(CntRackTmp).ductGraphicObject(rackObject(CntRackTmp).num)
            'for inlet and outlet setting..
            rackObject(CntRackTmp).thermalCond = rdr.ReadLine
            For x = 0 To rackObject(CntRackTmp).num - 1
                rackObject(CntRackTmp).flowRate(x) = Convert.ToDouble(rdr.ReadLine(), nfi)
                rackObject(CntRackTmp).flowRateUnit(x) = rdr.ReadLine
                rackObject(CntRackTmp).ductGraphicObject(x) = Nothing

                If rackObject(CntRackTmp).thermalCond = 0 Then
                    rackObject(CntRackTmp).heatload(x) = Convert.ToDouble(rdr.ReadLine(), nfi)
                    rackObject(CntRackTmp).heatloadunit(x) = rdr.ReadLine
                    ' Expected-rise lines exist only after version 2.03.
                    If ver_num > 2.03 Then
                        rackObject(CntRackTmp).expectrise(x) = Convert.ToDouble(rdr.ReadLine(), nfi)
                        rackObject(CntRackTmp).expectriseunit(x) = rdr.ReadLine
                    Else
                        ' The default rise of 20.0 in unit code 0 is converted through kelvin into
                        ' the current tmUnit, so it is stored in the unit the rest of the program
                        ' expects.
                        rackObject(CntRackTmp).expectrise(x) = returntempusingUnitAbsolute(returntokelvinAbsolute(20.0, 0), tmUnit)
                        rackObject(CntRackTmp).expectriseunit(x) = tmUnit
                    End If
                End If

                If rackObject(CntRackTmp).thermalCond = 1 Then
                    rackObject(CntRackTmp).tempRise(x) = Convert.ToDouble(rdr.ReadLine(), nfi)
                    rackObject(CntRackTmp).tempRiseunit(x) = rdr.ReadLine
                End If
            Next

            ' The flag is the last line read, and any text after it is ignored.
            rackObject(CntRackTmp).flag = rdr.ReadLine
            rdr.Close()
            mStream.Close()
            mStream.Dispose()
            Return True
        Catch ex As Exception
            MsgBox("Error is in SaveRack")
            Return False
        End Try

    End Function
#End Region


End Class
