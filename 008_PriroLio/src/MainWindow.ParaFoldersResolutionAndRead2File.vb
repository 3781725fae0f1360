' Sorts the result files of a parametric simulation into one folder per case, named
' SimLoc\SimName\SimName{n}, reading the case number n from each file's name. Three variants do
' the sorting. One loops over case numbers and matches trailing digits. One reads the number after
' the last underscore in a single pass over the study folder. The third does the same for a folder
' the user picks, and first calls CreateParaFolders. All three do nothing unless ArrAllParaSim has
' entries, build their paths from SimUserModule.SimLoc and SimName, and swallow every exception,
' so a failed move just leaves the file where it was. The class also changes the display mode
' through user32 and opens a .dtc file derived from f3name.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Imports System
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Math
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics
Imports Welvoro.RSFLib

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Auto selects the ANSI or Unicode entry point for the platform, and DEVMODE is passed ByRef
    ''' so the native call fills in the caller's structure.
    ''' </summary>
    Private Declare Auto Function EnumDisplaySettings Lib "user32.dll" (ByVal lpszDeviceName As String, ByVal iModeNum As Integer, ByRef lpDevMode As DEVMODE) As Boolean
    Private Declare Auto Function ChangeDisplaySettings Lib "user32.dll" (ByRef lpDevMode As DEVMODE, ByVal dwFlags As Integer) As Integer
    ''' <summary>
    ''' Scans the study folder once for each case number k, from ArrAllParaSim.Count down to 0. Each
    ''' file whose base name ends in k is moved into SimName{k}, with that number removed from its
    ''' name. Counting down lets two-digit cases take names such as temp12.txt before case 2 or case
    ''' 1 sees them. An exception outside the inner Try reaches the outer Catch and ends the whole
    ''' scan.
    ''' </summary>
    Private Function GenrateParaFoldersByTrailingNumber() As Integer
        Dim i As Integer = 0
        Try
            If (ArrAllParaSim.Count > 0) Then
                Dim j, k As Integer ' temperary files counter j, and working parametric folders counter of simulation K 
                Dim fileName As String
                Dim tempNewText As String
                Dim paraFolderPath As String
                j = ArrAllParaSim.Count()
                ' search for latest temp 
                k = j
                ' k reaches 0, so a folder named SimName0 is also checked.
                While (k >= 0)
                    paraFolderPath = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & k.ToString
                    tempNewText = SimUserModule.SimLoc & "\" & SimUserModule.SimName
                    ' Only the per-case folder must exist; cases without one are skipped. The
                    ' study folder is listed again on each pass, so files moved at a higher k no
                    ' longer appear.
                    If (System.IO.Directory.Exists(paraFolderPath)) Then
                        Dim di As New DirectoryInfo(tempNewText)
                        Dim fiArr() As FileInfo = di.GetFiles()
                        For Each fi As FileInfo In fiArr
                            Dim textToCheckTemp As String
                            Dim textToCheck As String
                            textToCheckTemp = fi.Name
                            If (textToCheckTemp.Length < 4) Then Continue For
                            If (textToCheckTemp <> "CoolSimpara.log" Or textToCheckTemp <> "parametric.out") Then

                                ' A name shorter than four characters is skipped above, and a name
                                ' with no dot is skipped below, so the scan goes on.
                                textToCheck = fi.Name.Substring(0, 4)
                                ' Names starting with mode, list or data, in any case, go to the
                                ' Else branch; all other names are matched by their trailing
                                ' digits.
                                If (Not (textToCheck.ToLower() = "mode") And Not (textToCheck.ToLower() = "list") And Not (textToCheck.ToLower() = "data")) Then
                                    If (fi.Name.LastIndexOf(".") < 0) Then Continue For
                                    Dim tempFileName, tempExtName As String
                                    tempFileName = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                                    tempExtName = fi.Name.Substring(fi.Name.LastIndexOf("."), fi.Name.Length - fi.Name.LastIndexOf("."))
                                    Dim matchingString As String
                                    ' For k above 9 the last two characters of the base name are
                                    ' the candidate, so temp12.txt at k = 12 gives "12" and base
                                    ' temp, and is moved as SimName12\temp.txt. A base name
                                    ' shorter than two characters makes Substring throw, and the
                                    ' outer Catch then ends the scan.
                                    If (k > 9) Then
                                        matchingString = tempFileName.Substring(tempFileName.Length - 2, 2)
                                        tempFileName = tempFileName.Substring(0, tempFileName.Length - 2)
                                    Else
                                        matchingString = tempFileName.Substring(tempFileName.Length - 1, 1)
                                        tempFileName = tempFileName.Substring(0, tempFileName.Length - 1)
                                        ' When two-digit cases exist (j > 9) and the character
                                        ' before the one-digit tail is also a digit, the tail is
                                        ' cleared so it can never equal k. For example, temp12.txt
                                        ' at k = 2 gives tail "2" and base temp1, so it is left
                                        ' for case 12 rather than taken by case 2.
                                        If (j > 9 AndAlso tempFileName.Length > 0 AndAlso Char.IsDigit(tempFileName.Chars(tempFileName.Length - 1))) Then
                                            matchingString = ""
                                        End If
                                    End If
                                    Dim refinedName As String
                                    refinedName = tempFileName & tempExtName
                                    Try
                                        ' A file whose tail differs from k stays in the study
                                        ' folder for a later, smaller k.
                                        If (k.ToString = matchingString) Then
                                            fileName = tempNewText & "\" & fi.Name
                                            System.IO.File.Move(tempNewText & "\" & fi.Name, paraFolderPath & "\" & refinedName)

                                        End If


                                    Catch ex As Exception
                                        ' When the move fails, the source file is left in the
                                        ' study folder.
                                    End Try

                                Else
                                    ' Only mode files are moved in this branch; list and data
                                    ' files stay in the study folder.
                                    textToCheck = fi.Name.Substring(0, 4)
                                    If (textToCheck.ToLower = "mode") Then
                                        Dim tempText As String
                                        Dim tempValue As String
                                        tempText = fi.Name
                                        ' The tail is cut from the full name, extension included,
                                        ' so only a name that ends in the case number itself
                                        ' matches: mode3 at k = 3 goes to SimName3\mode3 and keeps
                                        ' its name.
                                        If (k > 9) Then
                                            tempValue = tempText.Substring(tempText.Length - 2, 2)
                                        Else
                                            tempValue = tempText.Substring(tempText.Length - 1, 1)
                                        End If
                                        If (k.ToString() = tempValue) Then
                                            ' This Move is outside the inner Try, so a failure
                                            ' here goes to the outer Catch and stops the scan for
                                            ' every remaining file and case.
                                            System.IO.File.Move(tempNewText & "\" & fi.Name, paraFolderPath & "\" & tempText)
                                        End If
                                    End If

                                End If
                            End If
                        Next

                    End If
                    k = k - 1
                End While


            End If

        Catch ex As Exception
        End Try

    End Function
#Region "genrate parameteric folders"
    ''' <summary>
    ''' Sorts the study folder in a single pass, taking each case number from the file name rather
    ''' than looping over cases. Every move has its own Try, so one failure leaves only that file
    ''' behind. File.Move throws when the target SimName{n} folder does not exist, and that case is
    ''' swallowed the same way.
    ''' </summary>
    Private Function GenrateParaFolders() As Integer
        Dim i As Integer = 0
        Try
            If (ArrAllParaSim.Count > 0) Then
                Dim fileName As String
                Dim tempNewText As String
                Dim paraFolderPath As String
                paraFolderPath = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName
                tempNewText = SimUserModule.SimLoc & "\" & SimUserModule.SimName
                If (System.IO.Directory.Exists(tempNewText)) Then
                    Dim di As New DirectoryInfo(tempNewText)
                    Dim fiArr() As FileInfo = di.GetFiles()
                    For Each fi As FileInfo In fiArr
                        Dim textToCheck As String
                        textToCheck = fi.Name
                        Dim num_file As Integer
                        num_file = checkName(textToCheck)
                        ' Only files for which checkName returns 0 are sorted; all others are left
                        ' untouched.
                        If (num_file = 0) Then

                            Dim datastr As String
                            If (fi.Name.Length < 4) Then Continue For
                            datastr = fi.Name.Substring(0, 4)
                            ' Prefixes are compared in lower case, so Mode_3 and MODE_3 also take
                            ' the Else branch.
                            If (Not (datastr.ToLower() = "mode") And Not (datastr.ToLower() = "data") And Not (datastr.ToLower() = "para")) Then
                                Dim tempFileName, tempExtName As String
                                If (fi.Name.LastIndexOf(".") < 0) Then Continue For
                                tempFileName = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                                tempExtName = fi.Name.Substring(fi.Name.LastIndexOf("."), fi.Name.Length - fi.Name.LastIndexOf("."))
                                Dim matchingString As String
                                ' The case number is everything after the last underscore, so
                                ' temp_4.txt goes to SimName4\temp.txt. A name with no underscore
                                ' is skipped.
                                If (tempFileName.LastIndexOf("_") < 0) Then Continue For
                                matchingString = tempFileName.Substring((tempFileName.LastIndexOf("_") + 1), tempFileName.Length - tempFileName.LastIndexOf("_") - 1)
                                Dim refinedName As String
                                refinedName = tempFileName.Substring(0, tempFileName.LastIndexOf("_"))

                                refinedName = refinedName & tempExtName
                                Try
                                    fileName = tempNewText & "\" & fi.Name
                                    ' The suffix is not checked to be numeric, so res_a.txt
                                    ' targets a folder named SimNamea, and the move fails silently
                                    ' if that folder is absent.
                                    System.IO.File.Move(tempNewText & "\" & fi.Name, paraFolderPath & matchingString.ToString & "\" & refinedName)

                                Catch ex As Exception
                                End Try


                            Else
                                Try
                                datastr = fi.Name.Substring(0, 4)
                                If (datastr.ToLower = "mode") Then
                                    Dim tempText As String
                                    Dim tempValue As String
                                    tempText = fi.Name
                                    ' Everything after the fifth character is taken as the case
                                    ' number, which assumes one separator after "mode": mode_3
                                    ' goes to SimName3\mode_3 with its name kept. A name of
                                    ' exactly four characters makes Substring throw, and the Catch
                                    ' below skips the file.
                                    tempValue = tempText.Substring(5, tempText.Length - 5)
                                    ' A failure here leaves the file in place and the scan goes
                                    ' on to the next file.
                                    System.IO.File.Move(tempNewText & "\" & fi.Name, paraFolderPath & tempValue.ToString & "\" & tempText)
                                End If
                                If (datastr.ToLower = "para") Then
                                    Dim tempText As String
                                    Dim tempValue As String
                                    Dim tempExt As String
                                    tempText = fi.Name
                                    ' A para name with no dot makes LastIndexOf return -1, so
                                    ' Substring throws and the file stays put.
                                    tempText = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                                    Dim tempnameCheck As String
                                    Dim tempX, tempY, tempZ As String
                                    tempExt = fi.Name.Substring(fi.Name.LastIndexOf("."), fi.Name.Length - fi.Name.LastIndexOf("."))
                                    tempnameCheck = tempText.Substring(0, 4)
                                    ' para5.txt gives base para5, extension .txt and number 5, and
                                    ' is moved as SimName5\para.txt: the digits leave the name and
                                    ' the original extension is kept.
                                    tempValue = tempText.Substring(4, tempText.Length - 4)
                                    tempZ = tempnameCheck & tempExt
                                    System.IO.File.Move(tempNewText & "\" & fi.Name, paraFolderPath & tempValue.ToString & "\" & tempZ)
                                End If
                                If (datastr.ToLower = "data") Then
                                    Dim tempText As String
                                    Dim tempValue As String
                                    Dim tempExt As String
                                    tempText = fi.Name
                                    tempText = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                                    Dim tempnameCheck As String
                                    Dim tempX, tempY, tempZ As String
                                    ' Data files are not sent to a case folder. They are renamed
                                    ' in place with the last underscore removed and the extension
                                    ' replaced by .html, so data_out_2.htm becomes data_out2.html.
                                    ' A data name without an underscore throws and is left
                                    ' unchanged.
                                    tempnameCheck = tempText.Substring(0, tempText.LastIndexOf("_"))
                                    tempValue = tempText.Substring(tempText.LastIndexOf("_") + 1, tempText.Length - tempText.LastIndexOf("_") - 1)

                                    tempZ = tempnameCheck & tempValue & ".html"
                                    System.IO.File.Move(tempNewText & "\" & fi.Name, tempNewText & "\" & tempZ)
                                End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
        End Try

    End Function
#End Region
#Region "generating parametric folders for Analyzer 11.0"
    ''' <summary>
    ''' Same sort as GenrateParaFolders, but it reads from Selectedpath and filters with
    ''' checkNameParametricOut. It also moves coolsimpara.log and list_of_files.txt up to the study folder.
    ''' </summary>
    Private Function GenrateParaFoldersForManualRPTView(ByVal Selectedpath As String) As Integer
        Dim i As Integer = 0
        Try
            If (ArrAllParaSim.Count > 0) Then
                ' CreateParaFolders runs before any move, and only when ArrAllParaSim has entries.
                ' An empty list or a missing Selectedpath leaves every file where it is.
                CreateParaFolders()
                Dim fileName As String
                Dim tempNewText As String
                Dim paraFolderPath As String
                paraFolderPath = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName
                tempNewText = SimUserModule.SimLoc & "\" & SimUserModule.SimName
                Dim selpath As String
                selpath = Selectedpath
                If (System.IO.Directory.Exists(selpath)) Then
                    Dim di As New DirectoryInfo(selpath)
                    Dim fiArr() As FileInfo = di.GetFiles()
                    For Each fi As FileInfo In fiArr
                        Dim textToCheck As String
                        textToCheck = fi.Name
                        Dim num_file As Integer
                        ' checkNameParametricOut replaces checkName as the filter here; only a
                        ' result of 0 lets a file be sorted.
                        num_file = checkNameParametricOut(textToCheck)
                        If (num_file = 0) Then

                            Dim datastr As String
                            If (fi.Name.Length < 4) Then Continue For
                            datastr = fi.Name.Substring(0, 4)
                            ' Six prefixes are excluded here, adding down, cool and list to those
                            ' of GenrateParaFolders. This routes coolsimpara.log and
                            ' list_of_files.txt to the Else branch, where they are matched by full
                            ' name.
                            If (Not (datastr.ToLower() = "mode") And Not (datastr.ToLower() = "down") And Not (datastr.ToLower() = "para") And Not (datastr.ToLower() = "cool") And Not (datastr.ToLower() = "list") And Not (datastr.ToLower() = "data")) Then
                                Dim tempFileName, tempExtName As String
                                If (fi.Name.LastIndexOf(".") < 0) Then Continue For
                                tempFileName = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                                tempExtName = fi.Name.Substring(fi.Name.LastIndexOf("."), fi.Name.Length - fi.Name.LastIndexOf("."))
                                Dim matchingString As String
                                If (tempFileName.LastIndexOf("_") < 0) Then Continue For
                                matchingString = tempFileName.Substring((tempFileName.LastIndexOf("_") + 1), tempFileName.Length - tempFileName.LastIndexOf("_") - 1)
                                Dim refinedName As String
                                refinedName = tempFileName.Substring(0, tempFileName.LastIndexOf("_"))

                                refinedName = refinedName & tempExtName
                                Try
                                    fileName = selpath & "\" & fi.Name
                                    ' Files leave the selected folder for the study's own case
                                    ' folders, not for subfolders of Selectedpath, so temp_4.txt
                                    ' becomes SimLoc\SimName\SimName4\temp.txt.
                                    System.IO.File.Move(selpath & "\" & fi.Name, paraFolderPath & matchingString.ToString & "\" & refinedName)

                                Catch ex As Exception
                                End Try


                            Else
                                ' One Try covers every reserved-prefix move here, so a failed
                                ' move leaves the source file in the selected folder.
                                Try
                                    fileName = selpath & "\" & fi.Name
                                    ' Files starting with down, and cool or list files other than
                                    ' the two named below, match none of the tests and stay in the
                                    ' selected folder.
                                    datastr = fi.Name.Substring(0, 4)
                                    If (datastr.ToLower = "mode") Then
                                        Dim tempText As String
                                        Dim tempValue As String
                                        tempText = fi.Name
                                        ' As in GenrateParaFolders, mode_3 lands in SimName3 under
                                        ' its own name.
                                        tempValue = tempText.Substring(5, tempText.Length - 5)
                                        System.IO.File.Move(selpath & "\" & fi.Name, paraFolderPath & tempValue.ToString & "\" & tempText)
                                    End If
                                    If (datastr.ToLower = "para") Then
                                        Dim tempText As String
                                        Dim tempValue As String
                                        Dim tempExt As String
                                        tempText = fi.Name
                                        tempText = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                                        Dim tempnameCheck As String
                                        Dim tempX, tempY, tempZ As String
                                        tempExt = fi.Name.Substring(fi.Name.LastIndexOf("."), fi.Name.Length - fi.Name.LastIndexOf("."))
                                        tempnameCheck = tempText.Substring(0, 4)
                                        tempValue = tempText.Substring(4, tempText.Length - 4)
                                        tempZ = tempnameCheck & tempExt
                                        System.IO.File.Move(selpath & "\" & fi.Name, paraFolderPath & tempValue.ToString & "\" & tempZ)
                                    End If
                                    If (datastr.ToLower = "data") Then
                                        Dim tempText As String
                                        Dim tempValue As String
                                        Dim tempExt As String
                                        tempText = fi.Name
                                        tempText = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                                        Dim tempnameCheck As String
                                        Dim tempX, tempY, tempZ As String
                                        tempnameCheck = tempText.Substring(0, tempText.LastIndexOf("_"))
                                        tempValue = tempText.Substring(tempText.LastIndexOf("_") + 1, tempText.Length - tempText.LastIndexOf("_") - 1)

                                        tempZ = tempnameCheck & tempValue & ".html"
                                        ' Data files from the selected folder go to the study
                                        ' folder itself, renamed, so data_out_2.htm becomes
                                        ' SimLoc\SimName\data_out2.html.
                                        System.IO.File.Move(selpath & "\" & fi.Name, tempNewText & "\" & tempZ)

                                    End If
                                    ' The match ignores case, but the file always lands under the
                                    ' lowercase name. An existing file of that name makes the move
                                    ' throw, and the source then stays in the selected folder.
                                    If (fi.Name.ToLower() = "coolsimpara.log") Then
                                        System.IO.File.Move(selpath & "\" & fi.Name, tempNewText & "\coolsimpara.log")
                                    End If
                                    If (fi.Name.ToLower() = "list_of_files.txt") Then
                                        System.IO.File.Move(selpath & "\" & fi.Name, tempNewText & "\list_of_files.txt")
                                    End If
                                Catch ex As Exception
                                End Try

                            End If
                        End If
                    Next
                End If
            End If


        Catch ex As Exception
        End Try

    End Function
#End Region

    ''' <summary>
    ''' Reads the mode at index 0 of the default display device (Nothing as the device name) and
    ''' overwrites its width, height and colour depth. It then applies the result with
    ''' ChangeDisplaySettings. Returns False when mode 0 cannot be read or when the change is not
    ''' reported as successful.
    ''' </summary>
    Public Function SetResolution(ByVal Width As Integer, ByVal Height As Integer, ByVal BitsPerPixel As Short) As Boolean
        Dim DevM As New DEVMODE()

        Dim lResult As Integer
        Dim Retval As Boolean

        If Not EnumDisplaySettings(Nothing, 0, DevM) Then
            Return False
        End If

        ' ChangeDisplaySettings ignores any field not flagged here, such as the refresh rate
        ' copied from mode 0.
        DevM.dmFields = 1835008 ' DM_BITSPERPEL Or DM_PELSWIDTH Or DM_PELSHEIGHT
        DevM.dmPelsWidth = Width
        DevM.dmPelsHeight = Height
        DevM.dmBitsPerPel = BitsPerPixel

        ' A flags value of 0 changes the mode for the current session only; nothing is written to
        ' the registry.
        lResult = ChangeDisplaySettings(DevM, 0)

        ' 0 is DISP_CHANGE_SUCCESSFUL; any other code, including one asking for a restart, gives
        ' False.
        If lResult = 0 Then
            Retval = True
        Else
            Retval = False
        End If

        Return Retval
    End Function
    ''' <summary>
    ''' Derives the .dtc path by replacing the last three characters of f3name, so C:\sims\run.xyz
    ''' becomes C:\sims\run.dtc. It stores that path in the shared field f2name and hands it to
    ''' read2fileEx, whose result is returned. f3name must be at least three characters long,
    ''' because Remove otherwise throws and nothing here catches it.
    ''' </summary>
    Public Function read2file(ByVal Doc As Welvoro.CoolSim.CoolSimDoc) As Boolean
        Dim ReturnVal As Boolean = False
        f2name = f3name.Remove(f3name.Length - 3, 3)
        f2name = f2name & "dtc"
        ' A missing file shows an error box and returns False without calling read2fileEx, but
        ' f2name still keeps the derived path.
        If System.IO.File.Exists(f2name) = False Then
            MsgBox("File does not exist at the specified path", vbCritical, "CoolSim")
            Return ReturnVal
        End If
        ReturnVal = read2fileEx(Doc, f2name)
        Return ReturnVal

    End Function

End Class
