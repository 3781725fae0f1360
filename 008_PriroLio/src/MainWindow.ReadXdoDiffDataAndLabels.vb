' Loads per-point results for supply cooling objects from journal files in the simulation folder
' and drives the color legend that displays them. readxdoData and readdiffData each read a row
' file (two temperatures and a mass rate per point) and then a flux file. The values go into the
' XDO or Diff arrays of the shared SupCoolobject array. Objects are walked in index order, so the
' files' line order must match that order. When a parallel-simulation trial is selected in
' cmbParaSimForCV, the files come from that trial's subfolder. colorLabel paints two identical
' 24-step blue-to-red scales, and putthelabel or puttilelabel write nine values along them for a
' given min and max.
Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Threading.Thread
Imports System.Text.RegularExpressions
Imports System.Convert
Imports Microsoft.Win32
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Legend controls: leg1 through leg24 are the 24 swatches colorLabel paints from blue to red,
    ''' and legv1 through legv9 hold the nine values that putthelabel and puttilelabel spread over
    ''' them.
    ''' </summary>
    Friend WithEvents legv9 As System.Windows.Forms.Label
    Friend WithEvents leg24 As System.Windows.Forms.Label
    Friend WithEvents leg23 As System.Windows.Forms.Label
    Friend WithEvents legv8 As System.Windows.Forms.Label
    Friend WithEvents legv7 As System.Windows.Forms.Label
    Friend WithEvents legv6 As System.Windows.Forms.Label
    Friend WithEvents legv5 As System.Windows.Forms.Label
    Friend WithEvents legv4 As System.Windows.Forms.Label
    Friend WithEvents legv3 As System.Windows.Forms.Label
    Friend WithEvents legv2 As System.Windows.Forms.Label
    Friend WithEvents leg22 As System.Windows.Forms.Label
    Friend WithEvents leg21 As System.Windows.Forms.Label
    Friend WithEvents leg20 As System.Windows.Forms.Label
    Friend WithEvents leg19 As System.Windows.Forms.Label
    Friend WithEvents leg18 As System.Windows.Forms.Label
    Friend WithEvents leg17 As System.Windows.Forms.Label
    Friend WithEvents leg16 As System.Windows.Forms.Label
    Friend WithEvents leg15 As System.Windows.Forms.Label
    Friend WithEvents leg14 As System.Windows.Forms.Label
    Friend WithEvents leg13 As System.Windows.Forms.Label
    Friend WithEvents leg12 As System.Windows.Forms.Label
    Friend WithEvents leg11 As System.Windows.Forms.Label
    Friend WithEvents leg10 As System.Windows.Forms.Label
    Friend WithEvents leg9 As System.Windows.Forms.Label
    Friend WithEvents leg8 As System.Windows.Forms.Label
    Friend WithEvents leg7 As System.Windows.Forms.Label
    Friend WithEvents leg6 As System.Windows.Forms.Label
    Friend WithEvents leg5 As System.Windows.Forms.Label
    Friend WithEvents leg4 As System.Windows.Forms.Label
    Friend WithEvents legv1 As System.Windows.Forms.Label
    Friend WithEvents leg3 As System.Windows.Forms.Label
    Friend WithEvents leg2 As System.Windows.Forms.Label
    Friend WithEvents leg1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Panel1 is raised last in colorLabel, so it ends up above LegendPlot and the two group boxes.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Fills XDO.rtTemp, spTemp, mass_rate and flux for XDO-made objects, first from pp-xdorow.jou
    ''' and then from xdo-flux.jou. It shows a message and returns False as soon as either file is
    ''' missing, and rows already read from the first file stay in place when the second is missing.
    ''' A line with no " = " leaves tokens with one element, so tokens(1) throws; a file that runs
    ''' out of lines throws too.
    ''' </summary>
    Public Function readxdoData() As Boolean
        Dim i, j As Integer
        Dim file As String
        ' A fixed "." decimal separator makes the journal numbers parse the same whatever the
        ' machine's regional settings.
        Dim format As New System.Globalization.NumberFormatInfo()
        format.NumberDecimalSeparator = "."

        ' Trial results live in a per-trial subfolder: for item "Trial3" the substring from index
        ' 5 is "3", giving SimLoc\SimName\SimName3\pp-xdorow.jou. With nothing selected, file
        ' stays unassigned, File.Exists returns False and the method stops with the message.
        If ArrAllParaSim.Count > 0 And ParaSimFlag = 1 Then
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                Dim str As String
                str = cmbParaSimForCV.SelectedItem.ToString
                Dim trialno As String
                trialno = str.Substring(5, str.Length - 5)
                file = SimLoc + "\" + SimName + "\" + SimName + trialno.ToString + "\pp-xdorow.jou"
            End If
        Else
            ' Without parallel trials the journal sits directly in the simulation folder.
            file = SimLoc + "\" + SimName + "\" + "pp-xdorow.jou"
        End If
        If System.IO.File.Exists(file) = False Then
            MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
            Return False
        Else
            ' Each point takes four lines of the form "label = value": room temperature, supply
            ' temperature, mass rate, and a fourth line read only to skip it.
            Dim reader As New IO.StreamReader(file)
            Dim tokens() As String
            Dim droppedList1(SupCool_count) As Double

            ' Non-parallel runs and Trial0 read every flagged XDO object in index order. Trial0
            ' cannot take the other branch, where its number would give index -1.
            If ParaSimFlag = 0 Or cmbParaSimForCV.SelectedItem = "Trial0" Then
                For i = 0 To (SupCool_count - 1)
                    If SupCoolobject(i).flag = True Then
                        If (SupCoolobject(i).make = SupCoolList.XDO) Then
                            ' ReDim with upper bound num gives num+1 slots and discards earlier
                            ' values; only indexes 0 to num-1 are filled.
                            ReDim SupCoolobject(i).XDO.rtTemp(SupCoolobject(i).num)
                            ReDim SupCoolobject(i).XDO.spTemp(SupCoolobject(i).num)
                            ReDim SupCoolobject(i).XDO.mass_rate(SupCoolobject(i).num)
                            For j = 0 To SupCoolobject(i).num - 1
                                tokens = Regex.Split(reader.ReadLine, " = ")
                                SupCoolobject(i).XDO.rtTemp(j) = Convert.ToDouble(tokens(1), format)
                                ' The parsed temperature is replaced in place by returntoFah's
                                ' result, while mass_rate below is stored as parsed.
                                SupCoolobject(i).XDO.rtTemp(j) = returntoFah(SupCoolobject(i).XDO.rtTemp(j))
                                tokens = Regex.Split(reader.ReadLine, " = ")
                                SupCoolobject(i).XDO.spTemp(j) = Convert.ToDouble(tokens(1), format)
                                SupCoolobject(i).XDO.spTemp(j) = returntoFah(SupCoolobject(i).XDO.spTemp(j))
                                tokens = Regex.Split(reader.ReadLine, " = ")
                                SupCoolobject(i).XDO.mass_rate(j) = Convert.ToDouble(tokens(1), format)
                                reader.ReadLine()
                            Next
                        End If
                    End If
                Next
            Else
                ' In a parallel trial the object list is ArrAllParaSim(trial - 1), so "Trial2"
                ' uses element 1. Only objects whose names appear in its ArrSup get real data.
                Dim supname As Integer
                Dim PSVO As New ParaSimVO
                Dim SupArray As New ArrayList
                Dim str As String
                str = cmbParaSimForCV.SelectedItem.ToString
                Dim trialno As String
                trialno = str.Substring(5, str.Length - 5)
                Dim trial As Integer
                trial = CInt(trialno)
                PSVO = ArrAllParaSim(trial - 1)
                SupArray = PSVO.ArrSup
                For i = 0 To (SupCool_count - 1)
                    ' Each object's name is checked against ArrSup entry by entry. A match reads
                    ' the object's points, or reads nothing if it is unflagged or not XDO, and
                    ' leaves the scan; reaching the last entry without a match falls to the
                    ' ElseIf. With an empty ArrSup no lines are consumed for any object.
                    For supname = 0 To SupArray.Count - 1
                        If SupArray(supname).ToString = SupCoolobject(i).name Then
                            If SupCoolobject(i).flag = True Then
                                If (SupCoolobject(i).make = SupCoolList.XDO) Then
                                    ReDim SupCoolobject(i).XDO.rtTemp(SupCoolobject(i).num)
                                    ReDim SupCoolobject(i).XDO.spTemp(SupCoolobject(i).num)
                                    ReDim SupCoolobject(i).XDO.mass_rate(SupCoolobject(i).num)
                                    For j = 0 To SupCoolobject(i).num - 1
                                        tokens = Regex.Split(reader.ReadLine, " = ")
                                        SupCoolobject(i).XDO.rtTemp(j) = Convert.ToDouble(tokens(1), format)
                                        SupCoolobject(i).XDO.rtTemp(j) = returntoFah(SupCoolobject(i).XDO.rtTemp(j))
                                        tokens = Regex.Split(reader.ReadLine, " = ")
                                        SupCoolobject(i).XDO.spTemp(j) = Convert.ToDouble(tokens(1), format)
                                        SupCoolobject(i).XDO.spTemp(j) = returntoFah(SupCoolobject(i).XDO.spTemp(j))
                                        tokens = Regex.Split(reader.ReadLine, " = ")
                                        SupCoolobject(i).XDO.mass_rate(j) = Convert.ToDouble(tokens(1), format)
                                        reader.ReadLine()
                                    Next
                                End If
                            End If
                            ' Exit For stops the scan after the first match, so a name listed
                            ' twice in ArrSup is read once.
                            Exit For
                        ElseIf supname = SupArray.Count - 1 Then
                            ReDim SupCoolobject(i).XDO.rtTemp(SupCoolobject(i).num)
                            ReDim SupCoolobject(i).XDO.spTemp(SupCoolobject(i).num)
                            ReDim SupCoolobject(i).XDO.mass_rate(SupCoolobject(i).num)
                            For j = 0 To SupCoolobject(i).num - 1
                                tokens = Regex.Split(reader.ReadLine, " = ")
                                tokens = Regex.Split(reader.ReadLine, " = ")
                                tokens = Regex.Split(reader.ReadLine, " = ")
                                SupCoolobject(i).XDO.rtTemp(j) = 0.0
                                SupCoolobject(i).XDO.spTemp(j) = 0.0
                                SupCoolobject(i).XDO.mass_rate(j) = 0.0
                            Next
                        End If
                    Next
                Next
            End If
            ' The row file is closed before the flux path is built, and the reader variable is
            ' reused for the flux file.
            reader.Close()
            ' Same trial-folder rule as the row file, now for xdo-flux.jou, which has one "label =
            ' value" line per point.
            If ArrAllParaSim.Count > 0 And ParaSimFlag = 1 Then
                If cmbParaSimForCV.SelectedIndex <> -1 Then
                    Dim str As String
                    str = cmbParaSimForCV.SelectedItem.ToString
                    Dim trialno As String
                    trialno = str.Substring(5, str.Length - 5)
                    file = SimLoc + "\" + SimName + "\" + SimName + trialno.ToString + "\xdo-flux.jou"
                End If
            Else
                file = SimLoc + "\" + SimName + "\" + "xdo-flux.jou"
            End If
            If System.IO.File.Exists(file) = False Then
                MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
                Return False
            Else
                reader = New IO.StreamReader(file)
                If ParaSimFlag = 0 Or cmbParaSimForCV.SelectedItem = "Trial0" Then
                    For i = 0 To (SupCool_count - 1)
                        If SupCoolobject(i).flag = True Then
                            If (SupCoolobject(i).make = SupCoolList.XDO) Then
                                ReDim SupCoolobject(i).XDO.flux(SupCoolobject(i).num)
                                For j = 0 To SupCoolobject(i).num - 1
                                    tokens = Regex.Split(reader.ReadLine, " = ")
                                    SupCoolobject(i).XDO.flux(j) = Convert.ToDouble(tokens(1), format)
                                    ' Flux is divided by 1000, made positive and rounded to two
                                    ' places: a line "flux = -12345.6" stores 12.35.
                                    SupCoolobject(i).XDO.flux(j) = Math.Abs(SupCoolobject(i).XDO.flux(j) / 1000)
                                    SupCoolobject(i).XDO.flux(j) = Math.Round(SupCoolobject(i).XDO.flux(j), 2)
                                Next
                            End If
                        End If
                    Next
                Else
                    ' Same trial filtering as the row file: matched names read one line per point,
                    ' and unmatched names consume one line per point and store 0.
                    Dim supname As Integer
                    Dim PSVO As New ParaSimVO
                    Dim SupArray As New ArrayList
                    Dim str As String
                    str = cmbParaSimForCV.SelectedItem.ToString
                    Dim trialno As String
                    trialno = str.Substring(5, str.Length - 5)
                    Dim trial As Integer
                    trial = CInt(trialno)
                    PSVO = ArrAllParaSim(trial - 1)
                    SupArray = PSVO.ArrSup
                    For i = 0 To (SupCool_count - 1)
                        For supname = 0 To SupArray.Count - 1
                            If SupArray(supname).ToString = SupCoolobject(i).name Then
                                If SupCoolobject(i).flag = True Then
                                    If (SupCoolobject(i).make = SupCoolList.XDO) Then
                                        ReDim SupCoolobject(i).XDO.flux(SupCoolobject(i).num)
                                        For j = 0 To SupCoolobject(i).num - 1
                                            tokens = Regex.Split(reader.ReadLine, " = ")
                                            SupCoolobject(i).XDO.flux(j) = Convert.ToDouble(tokens(1), format)
                                            SupCoolobject(i).XDO.flux(j) = Math.Abs(SupCoolobject(i).XDO.flux(j) / 1000)
                                            SupCoolobject(i).XDO.flux(j) = Math.Round(SupCoolobject(i).XDO.flux(j), 2)
                                        Next
                                    End If
                                End If
                                Exit For
                            ElseIf supname = SupArray.Count - 1 Then
                                ReDim SupCoolobject(i).XDO.flux(SupCoolobject(i).num)
                                For j = 0 To SupCoolobject(i).num - 1
                                    tokens = Regex.Split(reader.ReadLine, " = ")
                                    SupCoolobject(i).XDO.flux(j) = 0.0
                                Next
                            End If
                        Next
                    Next
                End If
                reader.Close()
                ' True is returned only after both files have been read through without an
                ' exception.
                Return True
            End If

        End If
    End Function
    ''' <summary>
    ''' Same two-file read as readxdoData, but into Diff arrays from pp-diffrow.jou and
    ''' diff-flux.jou, for every flagged object whose make is not XDV. There is no trial filtering:
    ''' the selected trial only picks the folder, and every qualifying object reads its block in
    ''' index order.
    ''' </summary>
    Public Function readdiffData() As Boolean
        Dim format As New System.Globalization.NumberFormatInfo()
        format.NumberDecimalSeparator = "."
        Dim i, j As Integer
        Dim file As String
        ' Trial folder rule: "Trial4" gives SimLoc\SimName\SimName4\pp-diffrow.jou. No selection
        ' leaves file unassigned and ends in the missing-file message.
        If ArrAllParaSim.Count > 0 And ParaSimFlag = 1 Then
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                Dim str As String
                str = cmbParaSimForCV.SelectedItem.ToString
                Dim trialno As String
                trialno = str.Substring(5, str.Length - 5)
                file = SimLoc + "\" + SimName + "\" + SimName + trialno.ToString + "\pp-diffrow.jou"
            End If
        Else
            file = SimLoc + "\" + SimName + "\" + "pp-diffrow.jou"
        End If
        If System.IO.File.Exists(file) = False Then
            MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
            Return False
        Else
            Dim reader As New IO.StreamReader(file)
            Dim tokens() As String
            Dim droppedList1(SupCool_count) As Double
            ' Each qualifying object reads num points of four lines: room and supply temperature
            ' (both through returntoFah), mass rate, then a skipped line.
            For i = 0 To (SupCool_count - 1)
                If SupCoolobject(i).flag = True Then
                    If (SupCoolobject(i).make <> SupCoolList.XDV) Then
                        ReDim SupCoolobject(i).Diff.rtTemp(SupCoolobject(i).num)
                        ReDim SupCoolobject(i).Diff.spTemp(SupCoolobject(i).num)
                        ReDim SupCoolobject(i).Diff.mass_rate(SupCoolobject(i).num)
                        For j = 0 To SupCoolobject(i).num - 1
                            tokens = Regex.Split(reader.ReadLine, " = ")
                            SupCoolobject(i).Diff.rtTemp(j) = Convert.ToDouble(tokens(1), format)
                            SupCoolobject(i).Diff.rtTemp(j) = returntoFah(SupCoolobject(i).Diff.rtTemp(j))
                            tokens = Regex.Split(reader.ReadLine, " = ")
                            SupCoolobject(i).Diff.spTemp(j) = Convert.ToDouble(tokens(1), format)
                            SupCoolobject(i).Diff.spTemp(j) = returntoFah(SupCoolobject(i).Diff.spTemp(j))
                            tokens = Regex.Split(reader.ReadLine, " = ")
                            SupCoolobject(i).Diff.mass_rate(j) = Convert.ToDouble(tokens(1), format)
                            reader.ReadLine()
                        Next
                    End If
                End If
            Next
            ' The row file is closed here, so an early return for a missing flux file leaves no
            ' reader open.
            reader.Close()
            If ArrAllParaSim.Count > 0 And ParaSimFlag = 1 Then
                If cmbParaSimForCV.SelectedIndex <> -1 Then
                    Dim str As String
                    str = cmbParaSimForCV.SelectedItem.ToString
                    Dim trialno As String
                    trialno = str.Substring(5, str.Length - 5)
                    file = SimLoc + "\" + SimName + "\" + SimName + trialno.ToString + "\diff-flux.jou"
                End If
            Else
                file = SimLoc + "\" + SimName + "\" + "diff-flux.jou"
            End If
            ' A missing flux file returns False after the Diff row arrays have already been
            ' refilled.
            If System.IO.File.Exists(file) = False Then
                MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
                Return False
            Else
                reader = New IO.StreamReader(file)
                For i = 0 To (SupCool_count - 1)
                    If SupCoolobject(i).flag = True Then
                        If (SupCoolobject(i).make <> SupCoolList.XDV) Then
                            ReDim SupCoolobject(i).Diff.flux(SupCoolobject(i).num)
                            For j = 0 To SupCoolobject(i).num - 1
                                tokens = Regex.Split(reader.ReadLine, " = ")
                                SupCoolobject(i).Diff.flux(j) = Convert.ToDouble(tokens(1), format)
                                ' Same scaling as the XDO flux: divide by 1000, take the absolute
                                ' value, round to two places, so 4567 becomes 4.57.
                                SupCoolobject(i).Diff.flux(j) = Math.Abs(SupCoolobject(i).Diff.flux(j) / 1000)
                                SupCoolobject(i).Diff.flux(j) = Math.Round(SupCoolobject(i).Diff.flux(j), 2)
                            Next
                        End If
                    End If
                Next
                reader.Close()
                Return True
            End If

        End If
    End Function
    ''' <summary>
    ''' Shows the plot legend in place of Panel2 and labelCrac, and paints the 24-step scale twice:
    ''' once on clr1-clr24 and once on leg1-leg24. Both sets get the same colors so the two legends
    ''' read alike. It returns Nothing.
    ''' </summary>
    Public Function colorLabel()
        Panel2.Visible = False
        labelCrac.Visible = False
        LegendPlot.Visible = True
        ' BringToFront calls stack in order, so each later control ends above the earlier ones and
        ' Panel1 finishes on top.
        LegendPlot.BringToFront()
        GroupBox23.BringToFront()
        GroupBox21.BringToFront()
        Panel1.BringToFront()
        ' The ramp runs from blue (0,0,255) through cyan at step 7, green at step 12 and yellow at
        ' step 17 to red at step 24, changing one channel at a time.
        clr1.BackColor = Color.FromArgb(255, 0, 0, 255)
        clr2.BackColor = Color.FromArgb(255, 0, 43, 255)
        clr3.BackColor = Color.FromArgb(255, 0, 85, 255)
        clr4.BackColor = Color.FromArgb(255, 0, 128, 255)
        clr5.BackColor = Color.FromArgb(255, 0, 170, 255)
        clr6.BackColor = Color.FromArgb(255, 0, 212, 255)
        clr7.BackColor = Color.FromArgb(255, 0, 255, 255)
        clr8.BackColor = Color.FromArgb(255, 0, 255, 204)
        clr9.BackColor = Color.FromArgb(255, 0, 255, 153)
        clr10.BackColor = Color.FromArgb(255, 0, 255, 102)
        clr11.BackColor = Color.FromArgb(255, 0, 255, 51)
        clr12.BackColor = Color.FromArgb(255, 0, 255, 0)
        clr13.BackColor = Color.FromArgb(255, 51, 255, 0)
        clr14.BackColor = Color.FromArgb(255, 102, 255, 0)
        clr15.BackColor = Color.FromArgb(255, 153, 255, 0)
        clr16.BackColor = Color.FromArgb(255, 204, 255, 0)
        clr17.BackColor = Color.FromArgb(255, 255, 255, 0)
        clr18.BackColor = Color.FromArgb(255, 255, 219, 0)
        clr19.BackColor = Color.FromArgb(255, 255, 182, 0)
        clr20.BackColor = Color.FromArgb(255, 255, 146, 0)
        clr21.BackColor = Color.FromArgb(255, 255, 109, 0)
        clr22.BackColor = Color.FromArgb(255, 255, 73, 0)
        clr23.BackColor = Color.FromArgb(255, 255, 36, 0)
        clr24.BackColor = Color.FromArgb(255, 255, 0, 0)

        ' The leg swatches keep the same 24 values as the clr swatches above, step for step.
        leg1.BackColor = Color.FromArgb(255, 0, 0, 255)
        leg2.BackColor = Color.FromArgb(255, 0, 43, 255)
        leg3.BackColor = Color.FromArgb(255, 0, 85, 255)
        leg4.BackColor = Color.FromArgb(255, 0, 128, 255)
        leg5.BackColor = Color.FromArgb(255, 0, 170, 255)
        leg6.BackColor = Color.FromArgb(255, 0, 212, 255)
        leg7.BackColor = Color.FromArgb(255, 0, 255, 255)
        leg8.BackColor = Color.FromArgb(255, 0, 255, 204)
        leg9.BackColor = Color.FromArgb(255, 0, 255, 153)
        leg10.BackColor = Color.FromArgb(255, 0, 255, 102)
        leg11.BackColor = Color.FromArgb(255, 0, 255, 51)
        leg12.BackColor = Color.FromArgb(255, 0, 255, 0)
        leg13.BackColor = Color.FromArgb(255, 51, 255, 0)
        leg14.BackColor = Color.FromArgb(255, 102, 255, 0)
        leg15.BackColor = Color.FromArgb(255, 153, 255, 0)
        leg16.BackColor = Color.FromArgb(255, 204, 255, 0)
        leg17.BackColor = Color.FromArgb(255, 255, 255, 0)
        leg18.BackColor = Color.FromArgb(255, 255, 219, 0)
        leg19.BackColor = Color.FromArgb(255, 255, 182, 0)
        leg20.BackColor = Color.FromArgb(255, 255, 146, 0)
        leg21.BackColor = Color.FromArgb(255, 255, 109, 0)
        leg22.BackColor = Color.FromArgb(255, 255, 73, 0)
        leg23.BackColor = Color.FromArgb(255, 255, 36, 0)
        leg24.BackColor = Color.FromArgb(255, 255, 0, 0)
    End Function
    ''' <summary>
    ''' Splits the min-max range into 23 intervals, one between each pair of the 24 swatches. It
    ''' writes nine values to both label sets at intervals 0, 3, ..., 21 and 23, rounded to two
    ''' places. With min 60 and max 83 the interval is 1, and the labels read 60, 63, 66, 69, 72,
    ''' 75, 78, 81, 83.
    ''' </summary>
    Public Function putthelabel(ByVal min As Double, ByVal max As Double)
        ' The last label steps two intervals instead of three, so it lands exactly on max; if min
        ' equals max, every label shows min.
        Dim scaleinter As Double = (max - min) / 23
        ' Assigning a Double to Text is an implicit conversion, so the number is formatted by the
        ' current culture.
        cdl1.Text = Math.Round(min, 2)
        cdl2.Text = Math.Round(min + (3 * scaleinter), 2)
        cdl3.Text = Math.Round(min + (6 * scaleinter), 2)
        cdl4.Text = Math.Round(min + (9 * scaleinter), 2)
        cdl5.Text = Math.Round(min + (12 * scaleinter), 2)
        cdl6.Text = Math.Round(min + (15 * scaleinter), 2)
        cdl7.Text = Math.Round(min + (18 * scaleinter), 2)
        cdl8.Text = Math.Round(min + (21 * scaleinter), 2)
        cdl9.Text = Math.Round(min + (23 * scaleinter), 2)

        ' legv1-legv9 get the same nine values as cdl1-cdl9, so both legends show the same scale.
        legv1.Text = Math.Round(min, 2)
        legv2.Text = Math.Round(min + (3 * scaleinter), 2)
        legv3.Text = Math.Round(min + (6 * scaleinter), 2)
        legv4.Text = Math.Round(min + (9 * scaleinter), 2)
        legv5.Text = Math.Round(min + (12 * scaleinter), 2)
        legv6.Text = Math.Round(min + (15 * scaleinter), 2)
        legv7.Text = Math.Round(min + (18 * scaleinter), 2)
        legv8.Text = Math.Round(min + (21 * scaleinter), 2)
        legv9.Text = Math.Round(min + (23 * scaleinter), 2)
    End Function
    ''' <summary>
    ''' Same nine-value scale as putthelabel, but shown as whole numbers when frUnit is 0 and with
    ''' two decimals otherwise. With min 0 and max 2300 the interval is 100, giving 0, 300, ...,
    ''' 2100, 2300.
    ''' </summary>
    Public Function puttilelabel(ByVal min As Double, ByVal max As Double)
        Dim scaleinter As Double = (max - min) / 23
        Dim Accuracy As Integer
        ' Math.Round rounds halves to even by default, so at zero places 2.5 shows as 2 and 3.5 as
        ' 4.
        If (frUnit = 0) Then Accuracy = 0 Else Accuracy = 2

        cdl1.Text = Math.Round(min, Accuracy)
        cdl2.Text = Math.Round(min + (3 * scaleinter), Accuracy)
        cdl3.Text = Math.Round(min + (6 * scaleinter), Accuracy)
        cdl4.Text = Math.Round(min + (9 * scaleinter), Accuracy)
        cdl5.Text = Math.Round(min + (12 * scaleinter), Accuracy)
        cdl6.Text = Math.Round(min + (15 * scaleinter), Accuracy)
        cdl7.Text = Math.Round(min + (18 * scaleinter), Accuracy)
        cdl8.Text = Math.Round(min + (21 * scaleinter), Accuracy)
        cdl9.Text = Math.Round(min + (23 * scaleinter), Accuracy)


        ' The legv labels repeat the cdl values at the same accuracy, so both legends agree.
        legv1.Text = Math.Round(min, Accuracy)
        legv2.Text = Math.Round(min + (3 * scaleinter), Accuracy)
        legv3.Text = Math.Round(min + (6 * scaleinter), Accuracy)
        legv4.Text = Math.Round(min + (9 * scaleinter), Accuracy)
        legv5.Text = Math.Round(min + (12 * scaleinter), Accuracy)
        legv6.Text = Math.Round(min + (15 * scaleinter), Accuracy)
        legv7.Text = Math.Round(min + (18 * scaleinter), Accuracy)
        legv8.Text = Math.Round(min + (21 * scaleinter), Accuracy)
        legv9.Text = Math.Round(min + (23 * scaleinter), Accuracy)
    End Function

End Class
