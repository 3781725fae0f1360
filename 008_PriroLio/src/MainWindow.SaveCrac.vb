' Reads one cooling unit's settings from a block of text lines into the crackObject entry the
' caller picks, even though the method is named as a save. Each field sits on its own line in a
' fixed order, and ver_num decides which optional fields the text holds and which get defaults
' instead. The text is taken from a RichTextBox, turned into ASCII bytes and read line by line
' through a StreamReader over a MemoryStream, so every ReadLine uses up exactly one field. For
' newer versions it also looks up the stored library model name in the library folders and falls
' back to a user-defined "New" component if it isn't there. Any exception shows a message box and
' makes the method return False.
Imports Welvoro.Comm
Imports Welvoro.CoolSim
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Object
Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.Gui
Imports System.Data
Imports System.Runtime.InteropServices

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " CRAC "
#End Region
    ''''''''''''''''''''''Save CRAC''''''''''''
    Public Function SaveCRAC(ByVal rtbTemp As System.Windows.Forms.RichTextBox, ByVal ver_num As Double, ByVal CntCrac As Integer) As Boolean
        ' Decimal fields are parsed with this provider, whose separator is ".", so a value such as
        ' "12.5" reads the same whatever the machine's regional settings are. The CInt and CBool
        ' fields don't use it.
        Dim formatprovider As New System.Globalization.NumberFormatInfo()
        formatprovider.NumberDecimalSeparator = "."
        Try
            Dim i, j As Integer
            Dim bytes() As Byte
            Dim ASCII As New ASCIIEncoding()
            ' ASCIIEncoding turns any non-ASCII character into "?", so a name with accented
            ' letters comes back changed in the name field.
            bytes = ASCII.GetBytes(rtbTemp.Text)
            Dim sourceTr As New System.IO.MemoryStream(bytes)
            Dim reader As New StreamReader(sourceTr)
            Dim temp_enum As Integer

            ' CntCrac must be a valid index into crackObject. An index that is out of range
            ' throws, goes to the Catch block and makes the method return False.
            temp_enum = CntCrac
            crackObject(temp_enum).visiblility = True
            ' From here on, the order of ReadLine calls is the text format itself. Adding,
            ' removing or moving a single read shifts every field after it onto the wrong line.
            crackObject(temp_enum).name = CStr(reader.ReadLine())
            ' remove_ext is only stored for versions above 2.06. For example, 2.07 reads a line
            ' here, while 2.06 reads nothing and gets False.
            If ver_num > 2.06 Then
                crackObject(temp_enum).remove_ext = CBool(reader.ReadLine())
            Else
                crackObject(temp_enum).remove_ext = False
            End If
            crackObject(temp_enum).Xunit = CInt(reader.ReadLine())
            crackObject(temp_enum).Yunit = CInt(reader.ReadLine())
            crackObject(temp_enum).lenUnit = CInt(reader.ReadLine())
            crackObject(temp_enum).widUnit = CInt(reader.ReadLine())
            crackObject(temp_enum).hghUnit = CInt(reader.ReadLine())
            ' These five position and size values are decimals, while the five unit fields above
            ' them are integer codes, read in the same X, Y, length, width, height order.
            crackObject(temp_enum).XPos = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).YPos = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).Len = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).Wid = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).Hgh = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).CrackStatus = CInt(reader.ReadLine())
            ' coilstat has a line only for the versions listed. Any other ver_num, such as 2.01,
            ' 2.10 or one above 2.15, reads nothing here and gets True.
            If ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 _
           Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 Or ver_num = 2.11 _
           Or ver_num = 2.13 Or ver_num = 2.15 Then
                crackObject(temp_enum).coilstat = CBool(reader.ReadLine())
            Else
                crackObject(temp_enum).coilstat = True
            End If
            crackObject(temp_enum).turningVane = CBool(reader.ReadLine())
            crackObject(temp_enum).FlowDirection = CStr(reader.ReadLine())
            ' FlowType is stored above 2.08, and Frontflowdir follows it only when FlowType is 1
            ' or 2. In every other case Frontflowdir holds the string "False", which is what
            ' CStr(False) gives.
            If ver_num > 2.08 Then
                crackObject(temp_enum).FlowType = CInt(reader.ReadLine())
                If crackObject(temp_enum).FlowType = 1 Or crackObject(temp_enum).FlowType = 2 Then
                    crackObject(temp_enum).Frontflowdir = CStr(reader.ReadLine())
                Else
                    crackObject(temp_enum).Frontflowdir = CStr(False)
                End If
            Else
                crackObject(temp_enum).FlowType = 0
                crackObject(temp_enum).Frontflowdir = CStr(False)
            End If
            crackObject(temp_enum).airFlow = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).airFlowUnit = CInt(reader.ReadLine())
            crackObject(temp_enum).ccSpec = CInt(reader.ReadLine())
            crackObject(temp_enum).heatRejec = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).heatRejecUnit = CInt(reader.ReadLine())
            crackObject(temp_enum).tempDrop = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).tempDropUnit = CInt(reader.ReadLine())
            crackObject(temp_enum).supTemp = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).supTempUnit = CInt(reader.ReadLine())
            ' The thermostat value and its unit have lines only in the listed versions. For any
            ' other version, neither field is assigned, so both keep whatever the array entry
            ' already held.
            If ver_num = 1.003 Or ver_num = 1.004 Or ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 _
            Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 _
            Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                crackObject(temp_enum).thermoStat = Convert.ToDouble(reader.ReadLine, formatprovider)
                crackObject(temp_enum).thermoStatUnit = CInt(reader.ReadLine())
            End If

            ' These four lines are the performance curve header. num is the point count that sizes
            ' the arrays and drives the point loop below, and method picks which unit code each
            ' point carries.
            crackObject(temp_enum).pCurve.flowRate = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).pCurve.flowRateUnit = CInt(reader.ReadLine())
            crackObject(temp_enum).pCurve.method = CInt(reader.ReadLine())
            crackObject(temp_enum).pCurve.num = CInt(reader.ReadLine())
            ' Versions that store the curve's unit settings read six lines here. The others get
            ' fixed defaults: tstat 75, heatu 6 and zero for the other units, and no lines are
            ' read for them.
            If ver_num = 1.003 Or ver_num = 1.004 Or ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 _
            Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 _
            Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                crackObject(temp_enum).pCurve.tstat = Convert.ToDouble(reader.ReadLine, formatprovider)
                crackObject(temp_enum).pCurve.tstatu = CInt(reader.ReadLine())
                crackObject(temp_enum).pCurve.retu = CInt(reader.ReadLine())
                crackObject(temp_enum).pCurve.tempu = CInt(reader.ReadLine())
                crackObject(temp_enum).pCurve.dropu = CInt(reader.ReadLine())
                crackObject(temp_enum).pCurve.heatu = CInt(reader.ReadLine())
            Else
                crackObject(temp_enum).pCurve.tstat = 75
                crackObject(temp_enum).pCurve.tstatu = 0
                crackObject(temp_enum).pCurve.retu = 0
                crackObject(temp_enum).pCurve.tempu = 0
                crackObject(temp_enum).pCurve.dropu = 0
                crackObject(temp_enum).pCurve.heatu = 6
            End If
            ' ReDim with upper bound num gives num+1 elements and drops any earlier contents. The
            ' loop fills only indexes 0 to num-1. For example, num = 3 makes arrays of length 4
            ' with the last slot left at 0. When num is 0 the loop doesn't run and each array has
            ' one zero element.
            ReDim crackObject(temp_enum).pCurve.data1(crackObject(temp_enum).pCurve.num)
            ReDim crackObject(temp_enum).pCurve.data2(crackObject(temp_enum).pCurve.num)
            ReDim crackObject(temp_enum).pCurve.data3(crackObject(temp_enum).pCurve.num)
            ReDim crackObject(temp_enum).pCurve.data4(crackObject(temp_enum).pCurve.num)
            ReDim crackObject(temp_enum).pCurve.data5(crackObject(temp_enum).pCurve.num)
            ReDim crackObject(temp_enum).pCurve.atu(crackObject(temp_enum).pCurve.num)
            ReDim crackObject(temp_enum).pCurve.hru(crackObject(temp_enum).pCurve.num)
            ReDim crackObject(temp_enum).pCurve.stu(crackObject(temp_enum).pCurve.num)
            ReDim crackObject(temp_enum).pCurve.tdu(crackObject(temp_enum).pCurve.num)
            For i = 0 To (crackObject(temp_enum).pCurve.num - 1)
                crackObject(temp_enum).pCurve.data1(i) = Convert.ToDouble(reader.ReadLine, formatprovider)
                crackObject(temp_enum).pCurve.data2(i) = Convert.ToDouble(reader.ReadLine, formatprovider)
                ' Only these versions store the three extra curve values per point. For older
                ' files, data3 to data5 stay at the zeros left by the ReDim.
                If ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 _
                Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 _
                Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                    crackObject(temp_enum).pCurve.data3(i) = Convert.ToDouble(reader.ReadLine, formatprovider)
                    crackObject(temp_enum).pCurve.data4(i) = Convert.ToDouble(reader.ReadLine, formatprovider)
                    crackObject(temp_enum).pCurve.data5(i) = Convert.ToDouble(reader.ReadLine, formatprovider)
                End If
                ' Each point always reads an air temperature unit, then one more unit code picked
                ' by method: 0 for hru, 1 for stu, 2 for tdu. A method outside 0 to 2 reads no
                ' second code, so each point takes one line less.
                crackObject(temp_enum).pCurve.atu(i) = CInt(reader.ReadLine())
                If crackObject(temp_enum).pCurve.method = 0 Then crackObject(temp_enum).pCurve.hru(i) = CInt(reader.ReadLine())
                If crackObject(temp_enum).pCurve.method = 1 Then crackObject(temp_enum).pCurve.stu(i) = CInt(reader.ReadLine())
                If crackObject(temp_enum).pCurve.method = 2 Then crackObject(temp_enum).pCurve.tdu(i) = CInt(reader.ReadLine())
            Next
            ' loc is read from the text for the listed versions. Below 1.004 it is worked out
            ' instead: with a turning vane, flow "+x" or "+z" gives 1 and any other direction
            ' gives -1, and without a vane it is 1. An unlisted version at 1.004 or above leaves
            ' loc unchanged.
            If ver_num = 1.004 Or ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 _
            Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 _
            Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                crackObject(temp_enum).loc = CInt(reader.ReadLine())
            Else
                If ver_num < 1.004 Then
                    If crackObject(temp_enum).turningVane Then
                        If crackObject(temp_enum).FlowDirection = "+x" Or crackObject(temp_enum).FlowDirection = "+z" Then
                            crackObject(temp_enum).loc = 1
                        Else
                            crackObject(temp_enum).loc = -1
                        End If
                    Else
                        crackObject(temp_enum).loc = 1
                    End If
                End If
                ' recObject is cleared only on this path, for versions that don't store loc. The
                ' listed versions leave it as it was.
                crackObject(temp_enum).recObject = Nothing

            End If
            ' Versions from 1.005 on store the library type, the model name and a user-defined
            ' flag, in that order. The type and name are read first, and the flag is read in one
            ' of the two branches further down.
            If ver_num = 1.005 Or ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 _
            Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then
                Dim cracname As String
                Dim cracLibType As String
                Dim liblen As Integer
                Dim _file As Boolean = False
                Dim appDir As String
                Dim fileEntries As String()
                Dim i_string As Integer
                Dim temp_dir As String
                cracLibType = reader.ReadLine
                cracname = reader.ReadLine
                _file = False

                ' Raised-floor rooms look in the Liebert folder and other rooms in
                ' TopFlow_Liebert. This folder is listed whatever the library type is, so if it is
                ' missing, Directory.GetFiles throws and the method returns False.
                appDir = findDir()
                If objRoom.RaisedFloor Then
                    temp_dir = appDir + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\Liebert\"
                Else
                    temp_dir = appDir + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\TopFlow_Liebert\"
                End If

                fileEntries = Directory.GetFiles(temp_dir)
                ' Each entry is cut down to its bare file name without extension and compared with
                ' the stored name. A match sets _file and stops the search. A stored name of "New"
                ' stops at the first entry with _file still False, so the "New" path below is
                ' taken.
                If cracLibType = "Liebert" Then
                    liblen = fileEntries.Length - 1
                    For i_string = 0 To liblen
                        fileEntries(i_string) = fileEntries(i_string).Remove(0, fileEntries(i_string).LastIndexOf("\") + 1)
                        fileEntries(i_string) = System.IO.Path.GetFileNameWithoutExtension(fileEntries(i_string))
                        If cracname <> "New" Then
                            If fileEntries(i_string) <> cracname Then
                                _file = False
                            Else
                                _file = True
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If
                ' DataAire models are matched the same way, against their own folder, which takes
                ' the place of the listing made above.
                If cracLibType = "DataAire" Then
                    temp_dir = appDir + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\DataAire\"
                    fileEntries = Directory.GetFiles(temp_dir)
                    liblen = fileEntries.Length - 1
                    For i_string = 0 To liblen
                        fileEntries(i_string) = fileEntries(i_string).Remove(0, fileEntries(i_string).LastIndexOf("\") + 1)
                        fileEntries(i_string) = System.IO.Path.GetFileNameWithoutExtension(fileEntries(i_string))
                        If cracname <> "New" Then
                            If fileEntries(i_string) <> cracname Then
                                _file = False
                            Else
                                _file = True
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If
                ' APC models follow the same matching rules, in the APC folder.
                If cracLibType = "APC" Then
                    temp_dir = appDir + "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\APC\"
                    fileEntries = Directory.GetFiles(temp_dir)
                    liblen = fileEntries.Length - 1
                    For i_string = 0 To liblen
                        fileEntries(i_string) = fileEntries(i_string).Remove(0, fileEntries(i_string).LastIndexOf("\") + 1)
                        fileEntries(i_string) = System.IO.Path.GetFileNameWithoutExtension(fileEntries(i_string))
                        If cracname <> "New" Then
                            If fileEntries(i_string) <> cracname Then
                                _file = False
                            Else
                                _file = True
                                Exit For
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If
                ' User-defined models live under the user working directory rather than the
                ' application folder. If that folder doesn't exist, no search runs and _file stays
                ' False. Here "New" doesn't end the loop, but it can never set _file.
                If cracLibType = "User Defined" Then
                    temp_dir = getUserWorkingDir() + "\CoolSim_Files\User_Lib\CRAC_Lib\"
                    If Directory.Exists(temp_dir) Then
                        fileEntries = Directory.GetFiles(temp_dir)
                        liblen = fileEntries.Length - 1
                        For i_string = 0 To liblen
                            fileEntries(i_string) = fileEntries(i_string).Remove(0, fileEntries(i_string).LastIndexOf("\") + 1)
                            fileEntries(i_string) = System.IO.Path.GetFileNameWithoutExtension(fileEntries(i_string))
                            If cracname <> "New" Then
                                If fileEntries(i_string) <> cracname Then
                                    _file = False

                                Else
                                    _file = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
                ' If no match was found, a message is shown, but only for a real name, not for
                ' "New". The user-defined flag line is still read and thrown away so the fields
                ' after it stay lined up. The unit then becomes a user-defined "New" component.
                If _file = False Then
                    If cracname <> "New" Then
                        MsgBox("""" + cracname + """" + " does not exist in the database, the CRAC Component will be modified as a New Component.", MsgBoxStyle.Information, "CoolSim - Database")
                        cracname = "New"
                    End If
                    reader.ReadLine()
                    crackObject(temp_enum).cracLibType = "User Defined"
                    crackObject(temp_enum).cracLib = "New"
                    crackObject(temp_enum).udef = True
                Else
                    ' On a match, the stored library type and name are kept and the user-defined
                    ' flag is taken from the text.
                    crackObject(temp_enum).cracLib = cracname
                    crackObject(temp_enum).cracLibType = cracLibType
                    crackObject(temp_enum).udef = CBool(reader.ReadLine())
                End If
            Else
                ' Files older than 1.005 carry no library lines, so the unit is always set up as a
                ' user-defined "New" component and no lines are read.
                crackObject(temp_enum).cracLibType = "User Defined"
                crackObject(temp_enum).cracLib = "New"
                crackObject(temp_enum).udef = True
            End If
            ' The color is stored as one signed integer in ARGB form, which Color.FromArgb turns
            ' back into the color.
            crackObject(temp_enum).color = Color.FromArgb(CInt(reader.ReadLine()))
            crackObject(temp_enum).Fill = CBool(reader.ReadLine())
            crackObject(temp_enum).Visible = CBool(reader.ReadLine())
            crackObject(temp_enum).flag = CBool(reader.ReadLine())
            ' A CrackStatus of 0 clears ln1, ln2 and text. Any other status leaves them as they
            ' were.
            If crackObject(temp_enum).CrackStatus = 0 Then
                crackObject(temp_enum).ln1 = Nothing
                crackObject(temp_enum).ln2 = Nothing
                crackObject(temp_enum).text = Nothing
            End If

            'inlet 
            crackObject(temp_enum).inl.num = CInt(reader.ReadLine())
            crackObject(temp_enum).inl.len = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).inl.lunit = CInt(reader.ReadLine())
            crackObject(temp_enum).inl.wid = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).inl.wunit = CInt(reader.ReadLine())
            ' statObject and dirObject are cleared for every version, between the inlet header and
            ' its offsets.
            crackObject(temp_enum).statObject = Nothing
            crackObject(temp_enum).dirObject = Nothing
            ' The inlet offset arrays use the same num+1 sizing as the curve arrays. Each of the
            ' num points then reads four lines: x offset, its unit, z offset, its unit.
            ReDim crackObject(temp_enum).inl.offx(crackObject(temp_enum).inl.num)
            ReDim crackObject(temp_enum).inl.offxu(crackObject(temp_enum).inl.num)
            ReDim crackObject(temp_enum).inl.offz(crackObject(temp_enum).inl.num)
            ReDim crackObject(temp_enum).inl.offzu(crackObject(temp_enum).inl.num)
            For j = 0 To crackObject(temp_enum).inl.num - 1

                crackObject(temp_enum).inl.offx(j) = Convert.ToDouble(reader.ReadLine, formatprovider)
                crackObject(temp_enum).inl.offxu(j) = CInt(reader.ReadLine())
                crackObject(temp_enum).inl.offz(j) = Convert.ToDouble(reader.ReadLine, formatprovider)
                crackObject(temp_enum).inl.offzu(j) = CInt(reader.ReadLine())
            Next
            ' The outlet block uses the same layout as the inlet: count, length and unit, width
            ' and unit, then count groups of four offset lines.
            crackObject(temp_enum).out.num = CInt(reader.ReadLine())
            crackObject(temp_enum).out.len = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).out.lunit = CInt(reader.ReadLine())
            crackObject(temp_enum).out.wid = Convert.ToDouble(reader.ReadLine, formatprovider)
            crackObject(temp_enum).out.wunit = CInt(reader.ReadLine())
            ReDim crackObject(temp_enum).out.offx(crackObject(temp_enum).out.num)
            ReDim crackObject(temp_enum).out.offxu(crackObject(temp_enum).out.num)
            ReDim crackObject(temp_enum).out.offz(crackObject(temp_enum).out.num)
            ReDim crackObject(temp_enum).out.offzu(crackObject(temp_enum).out.num)
            For j = 0 To crackObject(temp_enum).out.num - 1

                crackObject(temp_enum).out.offx(j) = Convert.ToDouble(reader.ReadLine, formatprovider)
                crackObject(temp_enum).out.offxu(j) = CInt(reader.ReadLine())
                crackObject(temp_enum).out.offz(j) = Convert.ToDouble(reader.ReadLine, formatprovider)
                crackObject(temp_enum).out.offzu(j) = CInt(reader.ReadLine())
            Next
            ' The seven library-link flags, four on the unit and three on its curve, have lines
            ' only in the listed versions. For older files all seven keep the values they already
            ' held.
            If ver_num = 1.0052 Or ver_num = 1.006 Or ver_num = 1.009 _
            Or ver_num = 1.113 Or ver_num = 1.114 Or ver_num = 2.0 Or ver_num = 2.02 Or ver_num = 2.03 Or ver_num = 2.04 Or ver_num = 2.05 Or ver_num = 2.06 Or ver_num = 2.07 Or ver_num = 2.08 Or ver_num = 2.09 _
            Or ver_num = 2.11 Or ver_num = 2.13 Or ver_num = 2.15 Then

                crackObject(temp_enum).libcool = CBool(reader.ReadLine())
                crackObject(temp_enum).libtempdrop = CBool(reader.ReadLine())
                crackObject(temp_enum).libperform = CBool(reader.ReadLine())
                crackObject(temp_enum).libsuptemp = CBool(reader.ReadLine())
                crackObject(temp_enum).pCurve.libcool = CBool(reader.ReadLine())
                crackObject(temp_enum).pCurve.libtempdrop = CBool(reader.ReadLine())
                crackObject(temp_enum).pCurve.libsuptemp = CBool(reader.ReadLine())
            End If
            ' Closing the StreamReader also closes the MemoryStream under it. The later Close and
            ' Dispose on sourceTr have no further effect.
            reader.Close()
            sourceTr.Close()
            sourceTr.Dispose()
            Return True
        Catch ex As Exception
            ' Any failure on the way, such as a badly formed number, a missing library folder or a
            ' bad index, ends up here. Fields assigned before the failure stay set on the
            ' crackObject entry.
            MsgBox("Error is in SaveRack")
            Return False
        End Try
    End Function

End Class
