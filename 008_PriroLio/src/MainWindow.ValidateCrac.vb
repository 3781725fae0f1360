' Checks whether a block of saved CRAC text can be read back field by field in the layout that a
' given file version expects. ValidateCRAC appends three sentinel lines to the text box, then
' re-reads the whole text through a StreamReader, consuming one line per field, with version
' checks deciding which lines exist. If reading ends exactly on the sentinels, the layout matched
' and the function returns True; a misaligned or unparsable line yields False. Along the way it
' looks up the CRAC's library entry on disk and may show message boxes.
Imports System.IO
Imports System.Data.OleDb
Imports GraphicObjects
Imports Welvoro.CoolSim
Imports System.Text
Imports System.Globalization
Imports GraphicsSurface
Imports RSFLib
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Returns True only when every expected line parses and the three lines left at the end are
    ''' the appended sentinels. The caller's text box is changed, and the sentinel lines stay
    ''' appended after the call.
    ''' </summary>
    Public Function ValidateCRAC(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double) As Boolean
        'Function is used to validate the crac Component
        Dim usnfo As NumberFormatInfo = New NumberFormatInfo()
        ' Numbers are parsed with "." as the decimal separator whatever the user's culture, so a
        ' saved "12.5" always reads as twelve and a half.
        usnfo.NumberDecimalSeparator = "."

        Try

            'Load Query
            rtbTemp.AppendText("Validate")
            rtbTemp.AppendText(vbNewLine)
            ' AppendText takes a string, so True is written as the text "True" and 320 as "320".
            rtbTemp.AppendText(True)
            rtbTemp.AppendText(vbNewLine)
            rtbTemp.AppendText(320)
            rtbTemp.AppendText(vbNewLine)

            Dim encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding

            ' The text is converted with ASCII, so any non-ASCII character becomes '?' before
            ' parsing.
            Dim b() As Byte = encoding.GetBytes(rtbTemp.Text)

            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(b)

            Dim sr As System.IO.StreamReader = New StreamReader(ms)

            ' Only element i = 0 is filled. The parsed record stays local to this function, whose
            ' only outputs are the Boolean result and any message boxes.
            Dim obj(1) As crack

            ReDim obj(1)
            Dim i As Integer
            i = 0

            obj(i).visiblility = True
            obj(i).name = sr.ReadLine() 'Load CRAC Name
            ' remove_ext has its own line only after 2.06. For 2.07 a line is read; for 2.06 the
            ' value defaults to False and no line is consumed.
            If ver_num > 2.06 Then
                obj(i).remove_ext = sr.ReadLine 'Load whether have to remove ext
            Else
                obj(i).remove_ext = False
            End If
            obj(i).Xunit = sr.ReadLine ' Load X position unit
            obj(i).Yunit = sr.ReadLine ' Load y position unit
            obj(i).lenUnit = sr.ReadLine 'Load crac pst component length unit
            obj(i).widUnit = sr.ReadLine 'Load crak post component width unit 
            obj(i).hghUnit = sr.ReadLine 'Load crack post component height unit

            obj(i).XPos = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).YPos = Convert.ToDouble(sr.ReadLine, usnfo)

            obj(i).Len = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).Wid = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).Hgh = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).CrackStatus = sr.ReadLine

            ' Version checks compare the Double exactly against the listed versions, so a version
            ' absent from the list, such as 2.14, takes the default branch and consumes no line.
            ' Here coilstat is read only for the listed versions and is otherwise set to True.
            If ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                obj(i).coilstat = sr.ReadLine
            Else
                obj(i).coilstat = True
            End If
            obj(i).turningVane = sr.ReadLine
            obj(i).FlowDirection = sr.ReadLine
            ' From 2.09 on, a FlowType line follows. Frontflowdir gets its own line only when
            ' FlowType is 1 or 2; otherwise it is False and nothing is read.
            If ver_num > 2.08 Then
                obj(i).FlowType = sr.ReadLine
                If obj(i).FlowType = 1 Or obj(i).FlowType = 2 Then
                    obj(i).Frontflowdir = sr.ReadLine
                Else
                    obj(i).Frontflowdir = False
                End If
            Else
                obj(i).FlowType = 0
                obj(i).FlowType = 0
            End If

            obj(i).airFlow = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).airFlowUnit = sr.ReadLine
            obj(i).ccSpec = sr.ReadLine
            obj(i).heatRejec = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).heatRejecUnit = sr.ReadLine
            obj(i).tempDrop = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).tempDropUnit = sr.ReadLine
            obj(i).supTemp = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).supTempUnit = sr.ReadLine

            ' The thermostat value and its unit are two lines that are present only in the listed
            ' versions.
            If ver_num = 1.003 Or ver_num = 1.004 Or ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                obj(i).thermoStat = sr.ReadLine

                obj(i).thermoStatUnit = sr.ReadLine
            End If
            obj(i).pCurve.flowRate = Convert.ToDouble(sr.ReadLine, usnfo)
            obj(i).pCurve.flowRateUnit = sr.ReadLine

            obj(i).pCurve.method = sr.ReadLine 'Load CRAC interpolation method

            ' num is the row count of the performance curve and sizes the arrays and the row loop
            ' below. A non-integer line here throws and ends in False.
            obj(i).pCurve.num = sr.ReadLine 'Load the number of rows of data in the CRAC  data grid

            ' For versions outside the list, the curve's thermostat and unit fields get fixed
            ' defaults instead of six lines being read.
            If ver_num = 1.003 Or ver_num = 1.004 Or ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then

                obj(i).pCurve.tstat = Convert.ToDouble(sr.ReadLine, usnfo)
                obj(i).pCurve.tstatu = sr.ReadLine
                obj(i).pCurve.retu = sr.ReadLine 'Read temp return unit
                obj(i).pCurve.tempu = sr.ReadLine 'Load CRAC performance curve temperature unit
                obj(i).pCurve.dropu = sr.ReadLine 'Load CRAC performance curve temperature drop unit
                obj(i).pCurve.heatu = sr.ReadLine 'Read CRAC performance curve heat unit
            Else
                obj(i).pCurve.tstat = 75
                obj(i).pCurve.tstatu = 0
                obj(i).pCurve.retu = 0
                obj(i).pCurve.tempu = 0
                obj(i).pCurve.dropu = 0
                obj(i).pCurve.heatu = 6
            End If

            ' ReDim to num gives num + 1 slots (0 to num), while the loop fills 0 to num - 1. With
            ' num = 0 the loop runs no times and consumes no row lines.
            ReDim obj(i).pCurve.data1(obj(i).pCurve.num)
            ReDim obj(i).pCurve.data2(obj(i).pCurve.num)
            ReDim obj(i).pCurve.data3(obj(i).pCurve.num)
            ReDim obj(i).pCurve.data4(obj(i).pCurve.num)
            ReDim obj(i).pCurve.data5(obj(i).pCurve.num)
            ReDim obj(i).pCurve.atu(obj(i).pCurve.num)
            ReDim obj(i).pCurve.hru(obj(i).pCurve.num)
            ReDim obj(i).pCurve.stu(obj(i).pCurve.num)
            ReDim obj(i).pCurve.tdu(obj(i).pCurve.num)
            Dim j, k As Integer

            ' Each row consumes two values, three more for the listed versions from 1.0052 on, and
            ' one unit line. It then reads one more unit line chosen by method: 0 reads hru, 1
            ' reads stu, 2 reads tdu, and any other method reads none. Example: a 2.05 file with
            ' method 1 and num = 3 consumes 3 × 7 = 21 lines.
            For j = 0 To obj(i).pCurve.num - 1
                obj(i).pCurve.data1(j) = Convert.ToDouble(sr.ReadLine, usnfo)
                obj(i).pCurve.data2(j) = Convert.ToDouble(sr.ReadLine, usnfo)

                If ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                    obj(i).pCurve.data3(j) = Convert.ToDouble(sr.ReadLine, usnfo)
                    obj(i).pCurve.data4(j) = Convert.ToDouble(sr.ReadLine, usnfo)
                    obj(i).pCurve.data5(j) = Convert.ToDouble(sr.ReadLine, usnfo)
                End If

                obj(i).pCurve.atu(j) = sr.ReadLine

                If obj(i).pCurve.method = 0 Then
                    obj(i).pCurve.hru(j) = sr.ReadLine
                End If

                If obj(i).pCurve.method = 1 Then
                    obj(i).pCurve.stu(j) = sr.ReadLine

                End If
                If obj(i).pCurve.method = 2 Then
                    obj(i).pCurve.tdu(j) = sr.ReadLine

                End If
            Next
            ' loc is read from the file for the listed versions. Before 1.004 it is derived: with
            ' turning vanes, FlowDirection "+x" or "+z" gives 1 and any other direction gives -1;
            ' without vanes it is 1. A version of 1.004 or above that is missing from the list
            ' leaves loc unchanged.
            If ver_num = 1.004 Or ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then

                obj(i).loc = sr.ReadLine
            Else
                If ver_num < 1.004 Then
                    If obj(i).turningVane Then
                        If obj(i).FlowDirection = "+x" Or obj(i).FlowDirection = "+z" Then
                            obj(i).loc = 1
                        Else
                            obj(i).loc = -1
                        End If
                    Else
                        obj(i).loc = 1
                    End If
                End If
                ' recObject is cleared only on this non-listed path.
                obj(i).recObject = Nothing
            End If


            ' In the library section, two lines give the library type and entry name. These are
            ' matched against file names on disk to decide whether the entry still exists.
            If ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                Dim cracLtyp As String = sr.ReadLine

                Dim cracLnam As String = sr.ReadLine
                Dim udef1 As Boolean = False

                Dim straDirWD As String = findDir()  'Find the CRAC library path

                Dim straDir As String

                ' The base folder depends on objRoom.RaisedFloor. Directory.GetFiles is called on
                ' it before the type is checked, so that folder must exist for every type;
                ' otherwise the exception ends in False.
                If objRoom.RaisedFloor = True Then
                    straDir = straDirWD + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\Liebert\"
                Else
                    straDir = straDirWD + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\TopFlow_Liebert\"
                End If
                Dim straFiles As String() = Directory.GetFiles(straDir)  'Find crac component files in the library
                Dim m As Integer

                ' Each vendor loop sets udef1 True only when cracLnam equals a file name stripped
                ' of folder and extension. A name of "New" stops the search at the first file with
                ' udef1 False.
                If cracLtyp = "Liebert" Then
                    For m = 0 To straFiles.Length - 1  'Remove CRAC file name from path
                        ' Strips the folder, then the extension after the last dot: "Unit.txt"
                        ' gives "Unit". A file name with no dot is kept.
                        straFiles(m) = straFiles(m).Remove(0, straFiles(m).LastIndexOf("\") + 1)
                        straFiles(m) = System.IO.Path.GetFileNameWithoutExtension(straFiles(m))
                        If cracLnam <> "New" Then
                            If straFiles(m) <> cracLnam Then
                                udef1 = False
                                Continue For
                            Else
                                udef1 = True
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If

                ' The DataAire and APC blocks repeat the same search in their own folders,
                ' replacing the straFiles list taken from the default folder.
                If cracLtyp = "DataAire" Then
                    straDir = straDirWD + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\DataAire\"
                    straFiles = Directory.GetFiles(straDir)
                    For m = 0 To straFiles.Length - 1
                        straFiles(m) = straFiles(m).Remove(0, straFiles(m).LastIndexOf("\") + 1)
                        straFiles(m) = System.IO.Path.GetFileNameWithoutExtension(straFiles(m))
                        If cracLnam <> "New" Then
                            If straFiles(m) <> cracLnam Then
                                udef1 = False
                                Continue For
                            Else
                                udef1 = True
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If


                If cracLtyp = "APC" Then
                    straDir = straDirWD + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\APC\"
                    straFiles = Directory.GetFiles(straDir)
                    For m = 0 To straFiles.Length - 1
                        straFiles(m) = straFiles(m).Remove(0, straFiles(m).LastIndexOf("\") + 1)
                        straFiles(m) = System.IO.Path.GetFileNameWithoutExtension(straFiles(m))
                        If cracLnam <> "New" Then
                            If straFiles(m) <> cracLnam Then
                                udef1 = False
                                Continue For
                            Else
                                udef1 = True
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If

                ' User-defined entries are searched under the user working folder, and if that
                ' folder is missing, udef1 stays False. Unlike the vendor loops, a name of "New"
                ' does not end this loop early, but it never sets udef1 either.
                If cracLtyp = "User Defined" Then
                    straDir = getUserWorkingDir() + "\CoolSim_Files\User_Lib\CRAC_Lib\"
                    If Directory.Exists(straDir) Then

                        straFiles = Directory.GetFiles(straDir)
                        For m = 0 To straFiles.Length - 1
                            straFiles(m) = straFiles(m).Remove(0, straFiles(m).LastIndexOf("\") + 1)
                            straFiles(m) = System.IO.Path.GetFileNameWithoutExtension(straFiles(m))
                            If cracLnam <> "New" Then
                                If straFiles(m) <> cracLnam Then
                                    udef1 = False
                                    Continue For
                                Else
                                    udef1 = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                End If

                ' When no entry matched, the udef line is still read and discarded so later fields
                ' stay aligned, and the component falls back to a new user-defined one. The user
                ' is told only when a real name was missing.
                If udef1 = False Then
                    If cracLnam <> "New" Then

                        MsgBox("""" & cracLnam & """ does not exist in the database, the CRAC Component will be modified as a New Component.", MsgBoxStyle.Information, "CoolSim - Database")
                        cracLnam = "New"

                    End If
                    sr.ReadLine()
                    obj(i).cracLibType = "User Defined"
                    obj(i).cracLib = "New"
                    obj(i).udef = True
                Else
                    obj(i).cracLib = cracLnam
                    obj(i).cracLibType = cracLtyp
                    obj(i).udef = sr.ReadLine
                End If
            Else
                ' Versions outside the list have no library lines at all and get the same new
                ' user-defined defaults.
                obj(i).cracLibType = "User Defined"
                obj(i).cracLib = "New"
                obj(i).udef = True
            End If

            ' The color line is converted to an Integer ARGB value; non-numeric text throws and
            ' gives False.
            obj(i).color = Color.FromArgb(sr.ReadLine)
            obj(i).Fill = sr.ReadLine
            obj(i).Visible = sr.ReadLine 'Load whether CRAC is visible or not
            obj(i).flag = sr.ReadLine 'Load whether CRAC is selected or not

            ' A CrackStatus of 0 clears the ln1, ln2 and text references.
            If obj(i).CrackStatus = 0 Then
                obj(i).ln1 = Nothing
                obj(i).ln2 = Nothing
                obj(i).text = Nothing
            End If

            ' The inlet block holds a count, a length and a width with their units, then four
            ' lines per inlet: x offset, unit, z offset, unit. Example: num = 2 consumes 5 + 8 =
            ' 13 lines.
            obj(i).inl.num = sr.ReadLine

            obj(i).inl.len = Convert.ToDouble(sr.ReadLine, usnfo) 'Load CRAC Inlet component length
            obj(i).inl.lunit = sr.ReadLine 'Load CRAC Inlet component lengtn unit
            obj(i).inl.wid = Convert.ToDouble(sr.ReadLine, usnfo) 'Load CRAC Inlet component width
            obj(i).inl.wunit = sr.ReadLine 'Load CRAC Inlet component width unit
            obj(i).statObject = Nothing 'Clear CRAC static pressure points
            obj(i).dirObject = Nothing 'Clear CRAC direction arrow
            ReDim obj(i).inl.offx(obj(i).inl.num)
            ReDim obj(i).inl.offxu(obj(i).inl.num)
            ReDim obj(i).inl.offz(obj(i).inl.num)
            ReDim obj(i).inl.offzu(obj(i).inl.num)
            For k = 0 To obj(i).inl.num - 1
                obj(i).inl.offx(k) = Convert.ToDouble(sr.ReadLine, usnfo)
                obj(i).inl.offxu(k) = sr.ReadLine
                obj(i).inl.offz(k) = Convert.ToDouble(sr.ReadLine, usnfo)
                obj(i).inl.offzu(k) = sr.ReadLine

            Next

            ' The outlet block has the same shape as the inlet block, so the same line count
            ' applies.
            obj(i).out.num = sr.ReadLine 'Load number of CRAC front outlet components
            obj(i).out.len = Convert.ToDouble(sr.ReadLine, usnfo) 'Load CRAC Front outlet  piecwise length
            obj(i).out.lunit = sr.ReadLine 'Load CRAC Front outlet piecewise component length
            obj(i).out.wid = Convert.ToDouble(sr.ReadLine, usnfo) 'Load CRAC Front outlet piecewise component width
            obj(i).out.wunit = sr.ReadLine 'Load CRAC Front outlet piecewise component width unit

            ReDim obj(i).out.offx(obj(i).out.num)
            ReDim obj(i).out.offxu(obj(i).out.num)
            ReDim obj(i).out.offz(obj(i).out.num)
            ReDim obj(i).out.offzu(obj(i).out.num)
            For k = 0 To obj(i).out.num - 1
                obj(i).out.offx(k) = Convert.ToDouble(sr.ReadLine, usnfo)
                obj(i).out.offxu(k) = sr.ReadLine

                obj(i).out.offz(k) = Convert.ToDouble(sr.ReadLine, usnfo)
                obj(i).out.offzu(k) = sr.ReadLine ' 'Load CRAC Front outlet piecewise location unit
            Next


            ' Seven library lines follow only for the listed versions from 1.0052 on. Each read
            ' consumes one line, keeping the sentinels aligned for those versions.
            If ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then

                obj(i).libcool = sr.ReadLine
                obj(i).libtempdrop = sr.ReadLine

                obj(i).libperform = sr.ReadLine

                obj(i).libsuptemp = sr.ReadLine
                obj(i).pCurve.libcool = sr.ReadLine

                obj(i).pCurve.libtempdrop = sr.ReadLine
                obj(i).pCurve.libtempdrop = sr.ReadLine
            End If

            ' If every field above consumed exactly its lines, these three reads land on the
            ' appended sentinels. Reading one line too few leaves a data line in version; reading
            ' one too many shifts the sentinels so version no longer holds "Validate".
            Dim version, required_version As String
            version = sr.ReadLine
            required_version = sr.ReadLine
            Dim exit_loop As Integer

            exit_loop = sr.ReadLine

            ' The reader and stream are closed before the result is decided.
            sr.Close()
            ms.Close()
            ms.Dispose()


            ' And evaluates all three parts, and required_version is converted from string to
            ' Boolean. Text that is neither Boolean nor numeric therefore throws and ends in False
            ' through the Catch.
            If version = "Validate" And required_version And exit_loop = 320 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception

            ' Any exception in the block shows this message and reports the text as invalid. This
            ' covers a parse failure, a missing library folder and an invalid conversion.
            MsgBox("Error is in ValidateCRAC")
            Return False
        End Try

    End Function

#End Region


End Class
