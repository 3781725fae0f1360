' Gathers numeric unit conversions, working-folder lookups, drawing helpers for crack outlines and
' labels, and readers that copy per-crack and per-block results from journal text files into the
' shared crackObject and blockObject arrays. Each conversion picks a factor or an offset from an
' integer unit code through Select Case, and a code with no Case leaves the value unchanged. The
' readers build their path from SimUserModule.SimLoc and SimName, adding a trial subfolder when
' ParaSimFlag is 1 and a trial is selected in cmbParaSimForCV. They then consume the file line by
' line in the same order as the object arrays, so the file order and the array order must match.
' readCracData also records the lowest nonzero supply temperature in glob_min.
Imports Welvoro.CoolSim
Imports Welvoro.Comm.Graphics
Imports Welvoro.Comm.General
Imports Welvoro.Comm.Gui
Imports Microsoft.Win32
Imports System.Threading
Imports System.IO
Imports Welvoro.RSFLib
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only readCracData writes this: the smallest nonzero sorted supply temperature, or 0 when it
    ''' finds none.
    ''' </summary>
    Private glob_min As Double

    ''' <summary>
    ''' Code 0 multiplies by 16.019, and code 1 or any unknown code returns den unchanged, so 2 with
    ''' code 0 gives 32.038.
    ''' </summary>
    Public Function returnDenusingUnit(ByVal den As Double, ByVal denu As Integer) As Double
        Select Case denu
            Case 0
                den = 16.019 * den
            Case 1
                den = 1 * den
        End Select
        Return den
    End Function
    ''' <summary>
    ''' Converts a temperature difference, not an absolute temperature, so no offset is applied. tu
    ''' 0 and 3 turn 9 into 5. tu 1 and 2 already have kelvin-sized degrees.
    ''' </summary>
    Public Function returntoKelvin(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0
                temp = temp * (5 / 9)
            Case 1
                temp = temp
            Case 2
                temp = temp
            Case 3
                temp = temp * (5 / 9)
        End Select
        Return temp
    End Function
    ''' <summary>
    ''' Inverse of returntoKelvin for differences, rounded to 3 places. For tu 1 or 2, 5 gives 9.
    ''' tu 0 and 3 are only rounded.
    ''' </summary>
    Public Function returntoDeltaF(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0
            ' Code 0 has an empty Case, so the value only passes through the rounding below.
            Case 1
                temp = temp * (9 / 5)
            Case 2
                temp = temp * (9 / 5)
            Case 3
                temp = temp
        End Select
        ' Rounding applies to every code, including unknown ones, so 1.23456 with code 3 returns
        ' 1.235.
        temp = Math.Round(temp, 3)
        Return temp
    End Function
    ''' <summary>
    ''' Converts an absolute temperature to kelvin. tu 0 turns 212 into 373.15, tu 2 adds 273.15,
    ''' and tu 3 scales by 5/9. Unknown codes return the input unchanged.
    ''' </summary>
    Public Function returntokelvinAbsolute(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0
                temp = ((temp - 32) * (5 / 9)) + 273.15
            Case 1
                temp = temp
            Case 2
                temp = temp + 273.15
            Case 3
                ' Code 3 only scales, with no offset. This matches the 1.8 factor that
                ' returntempusingUnitAbsolute uses for id 3, so 500 becomes 277.78 here and 500
                ' again there.
                temp = temp * (5 / 9)
        End Select
        Return temp
    End Function
    ''' <summary>
    ''' Inverse of returntokelvinAbsolute, rounded to 3 places, so 373.15 with id 0 gives 212. With no As
    ''' clause the result is an Object, and an id outside 0 to 3 returns Nothing.
    ''' </summary>
    Public Function returntempusingUnitAbsolute(ByVal temp As Double, ByVal id As Integer)
        Select Case id
            Case 0
                'kelvin to fahrenheit
                Return Math.Round(((temp - 273.15) * 1.8000) + 32, 3)
            Case 1
                ' Id 1 is kelvin already, so only rounding applies. For id 0, 300 K gives (26.85 ×
                ' 1.8) + 32 = 80.33.
                Return Math.Round(temp, 3)
            Case 2
                Return Math.Round(temp - 273.15, 3)
            Case 3
                'kelvin to rankine
                Return Math.Round(1.8 * temp, 3)
        End Select
    End Function
    ''' <summary>
    ''' Difference version of returntempusingUnitAbsolute with no offsets, so 5 K with id 0 gives 9. It has
    ''' the same Object result and returns Nothing for other ids.
    ''' </summary>
    Public Function returntempusingUnit(ByVal temp As Double, ByVal id As Integer)
        Select Case id
            Case 0
                ' A difference has no 32 offset, so only the 1.8 factor applies.
                Return Math.Round(((temp) * 1.8000), 3)
            Case 1
                Return Math.Round(temp, 3)
            Case 2
                Return Math.Round(temp, 3)
            Case 3
                'kelvin to rankine
                Return Math.Round(1.8 * (temp), 3)
        End Select
    End Function
    ''' <summary>
    ''' Only code 0 converts, so 1000 with code 0 gives about 0.472. Code 1 and unknown codes return
    ''' flow unchanged.
    ''' </summary>
    Public Function returnFlowtoSi(ByVal flow As Double, ByVal fu As Integer) As Double
        Select Case fu
            Case 0
                flow = flow * 4.7194744393264364E-04  'cfm to m3/s
            Case 1
                flow = flow * 1 'as it is
        End Select
        Return flow
    End Function
    ''' <summary>
    ''' Codes 0 to 6 each multiply by a fixed factor, and other codes leave heat unchanged. For
    ''' example, 2 with code 0 gives 2000, and 1 with code 6 gives 3517.
    ''' </summary>
    Public Function returntoWatt(ByVal heat As Double, ByVal hu As Integer) As Double
        Select Case hu
            Case 0
                heat = heat * 1000
            Case 1
                heat = heat * 1
            Case 2
                heat = heat * 1.3558
            Case 3
                heat = heat * 745.6999
            Case 4
                heat = heat * 0.2930833333333333
            Case 5
                heat = heat * 1.0E-07
            Case 6
                heat = heat * 3517
        End Select
        Return heat
    End Function
    ''' <summary>
    ''' Code 1 multiplies by 100, so 0.4567 becomes 45.67. Code 0 and unknown codes keep the value,
    ''' and every result is rounded to 2 places.
    ''' </summary>
    Public Function returntoPercent(ByVal open As Double, ByVal ou As Integer) As Double
        Select Case ou
            Case 0
                open = 1 * open
            Case 1
                open = 100 * open
        End Select
        open = Math.Round(open, 2)
        Return open
    End Function
    ''' <summary>
    ''' While proc is still running, this polls for error.log in path every 2 seconds, and each poll
    ''' is one more recursive call. It returns True as soon as the file appears. After the process
    ''' has exited, it returns True only if the file exists at that moment, otherwise False.
    ''' </summary>
    Public Function waitForFile(ByVal proc As Process, ByVal path As String) As Boolean
        Dim errorFile As String = path & "\error.log"
        ' HasExited is checked first, so a process that ends without writing error.log stops the
        ' polling with a False result.
        If Not proc.HasExited() Then
            If Not File.Exists(errorFile) Then
                Thread.Sleep(2000)
                Return Me.waitForFile(proc, path)
            Else
                Return True
            End If
        Else
            'already existed File Ensure that the file is not one already existed
            If File.Exists(errorFile) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Logs in with the stored user name and password and replaces the SessionId argument with the
    ''' session this returns. It then asks RetrieveFiles to fetch the status file for SimId into
    ''' SimLoc\SimName\.
    ''' </summary>
    Public Function GetSimStatus(ByVal SessionId As String, ByVal RsfUrl_Rsf As String, ByVal SimId As Integer) As Integer

        Dim SimStatus As Integer = Nothing
        SimUserModule.SimName = SimUserModule.SimName 'Set by User
        Dim DirOnClient As String = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\"
        Dim logFileStatusFlag As Boolean = False

        Dim status As Integer

        Dim dic As New SortedList()
        ' The single entry maps a label to download.log, which is the file name checked for after
        ' retrieval.
        dic.Add("Status File ", "download.log")

        Dim FluentRsfInterfaceObj As New FluentRsfInterface
        SessionId = FluentRsfInterfaceObj.Login(SimUserModule.userName, SimUserModule.userPasswd, RsfUrl_Rsf)

        ' Spaces in the simulation name are replaced by underscores before the name is passed to
        ' RetrieveFiles.
        logFileStatusFlag = FluentRsfInterfaceObj.RetrieveFiles(SessionId, DirOnClient, SimUserModule.SimName.Replace(" ", "_"), dic, SimId)

        If logFileStatusFlag = True And System.IO.File.Exists(DirOnClient & "download.log") Then
            Dim reader As StreamReader = New StreamReader(DirOnClient & "download.log")
            ' ReadLine gives a String, and VB converts it implicitly to the Integer status. A
            ' non-numeric line raises an InvalidCastException here.
            status = reader.ReadLine
        End If

        Return SimStatus

    End Function
    ''' <summary>
    ''' Reads CoolSimpara.log, where each line's first space-separated token is SimName followed by
    ''' a trial number and the third token is a status. arr(n) stores the status of trial n. max_tr
    ''' first takes the last "completed" trial in file order. The later scan from index 0 overrides
    ''' that only while arr has no gap. For example, trials 0 and 1 completed and trial 2 failed
    ''' give 1. Lines for trials 1 and 3 only give 3, because arr(0) is empty and ends the scan at
    ''' once.
    ''' </summary>
    Public Function ReturnLastCompleteTrialID() As Integer

        Dim max_tr As Integer
        Dim file_string As String
        ' arr(100) has slots 0 to 100. A trial number above 100, or a token that is not a number,
        ' throws. The exception is caught below, and the function then returns 0, the Integer
        ' default.
        Dim arr(100) As String

        Try

            SimUserModule.SimName = SimUserModule.SimName

            file_string = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\"

            If File.Exists(file_string & "CoolSimpara.log") Then
                Dim reader As StreamReader = New StreamReader(file_string & "CoolSimpara.log")
                Dim linecontents As String = reader.ReadLine
                Dim line_split() As String
                Dim temp_trial As String
                Dim temp_cnt As Integer
                ' The loop ends at the first empty line or at end of file, because in VB a Nothing
                ' string compares equal to "".
                While linecontents <> ""
                    ReDim line_split(3)
                    line_split = linecontents.Split(" ")
                    temp_trial = line_split(0)
                    ' With SimName "Room" and first token "Room3", this leaves "3", which VB
                    ' converts to 3 on the next line.
                    temp_trial = temp_trial.Substring(SimUserModule.SimName.Length)
                    temp_cnt = temp_trial
                    arr(temp_cnt) = line_split(2)
                    If line_split(2).ToLower = "completed" Then
                        max_tr = temp_cnt

                    End If
                    linecontents = reader.ReadLine
                End While

                ' arr.Count() is 101 here. In VB string comparison, an empty status also equals
                ' Nothing, so it ends the scan like a missing trial does.
                For i = 0 To arr.Count() - 1
                    If arr(i) <> Nothing Then
                        If arr(i).ToLower = "completed" Then
                            max_tr = i
                        End If
                    Else
                        Exit For
                    End If

                Next
                reader.Close()
            End If

            Return max_tr
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Both partition checks return True unconditionally.
    ''' </summary>
    Public Function checkForPartition() As Boolean
        Return True
    End Function
    Public Function checkPartitionByBlock() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Code 0 multiplies by 0.17614937466971994, and code 1 or any other code leaves res unchanged.
    ''' With no As clause, the Double comes back boxed as an Object.
    ''' </summary>
    Public Function returntoWSI(ByVal res As Double, ByVal id As Integer)
        Select Case id
            Case 0
                res = res * 0.17614937466971994
            Case 1
                res = res * 1
        End Select
        Return res
    End Function
    Public Function findDir() As String

        Return getUserWorkingDir()

    End Function
    ''' <summary>
    ''' Looks for the working folder in a fixed order. First comes the environment variable, and any
    ''' non-empty value is returned without checking that it exists. Next is the WorkingDir value
    ''' under SOFTWARE\&lt;company&gt;\&lt;product&gt; in HKCU, or in HKLM when the HKCU key is
    ''' absent. That value is used only if the folder exists. Otherwise the function falls back to
    ''' AppDirModule.AppDir.
    ''' </summary>
    Public Function getUserWorkingDir() As String

        Dim res As String = Environment.GetEnvironmentVariable("COOLSIM_LEGECY_WORKING_DIR")
        If Not String.IsNullOrEmpty(res) Then Return res

        ' getCompany and getAppName read the company and product names from the running assembly's
        ' version resource, so the registry path follows the executable's metadata.
        Dim k As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & getCompany() & "\" & getAppName, False)
        If k Is Nothing Then
            k = Registry.LocalMachine.OpenSubKey("SOFTWARE\" & getCompany() & "\" & getAppName, False)
        End If

        Dim dir As String = ""
        If Not (k Is Nothing) Then
            ' GetValue returns Nothing when WorkingDir is missing, and Directory.Exists(Nothing)
            ' is False, so that case falls through to the AppDir fallback.
            dir = k.GetValue("WorkingDir")
            k.Close()
        End If

        If System.IO.Directory.Exists(dir) Then Return dir

        Dim d1 As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim d2 As String
        If System.IO.Directory.Exists(d2) Then d2 = d2 & "\" & Environment.UserName
        Return AppDirModule.AppDir

    End Function
    ''' <summary>
    ''' Reads the ProductVersion field from the version resource of the executing assembly's file.
    ''' </summary>
    Public Function getVersionString() As String
        Dim v As System.Diagnostics.FileVersionInfo
        v = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Return v.ProductVersion
    End Function
    Public Function getAppName() As String
        Dim v As FileVersionInfo
        v = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Return v.ProductName
    End Function
    Public Function getCompany() As String
        Dim v As FileVersionInfo
        v = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Return v.CompanyName
    End Function
    ''' <summary>
    ''' Works only when temp has no files subfolder yet. It then creates that subfolder and copies
    ''' the Def and Set folders from AppDirModule.AppDir into it. An existing subfolder is left as
    ''' it is, and the function returns True either way.
    ''' </summary>
    Public Function createDir(ByVal temp As String) As Boolean
        If System.IO.Directory.Exists(temp & "\" & "CoolSim_Files") = False Then

            System.IO.Directory.CreateDirectory(temp & "\" & "CoolSim_Files")

            Dim fromPath As String

            Dim to_path As String

            fromPath = AppDirModule.AppDir
            ' to_path keeps the bare AppDir so the Set source path can still be built after
            ' fromPath has the Def suffix appended.
            to_path = fromPath
            fromPath = fromPath & "\" & "CoolSim_Def"

            CopyDirectory(fromPath, "" & temp & "\" & "CoolSim_Files" & "\" & "CoolSim_Def", False)
            to_path = to_path & "\" & "CoolSim_Set"
            CopyDirectory(to_path, temp & "\" & "CoolSim_Files" & "\" & "CoolSim_Set", False)

        End If
        Return True
    End Function
    'Draws the Crack in DT
    Public Function drawtext_crac(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal clr As System.Drawing.Color, ByVal cnt As Integer, ByVal loc As Integer, ByVal num As Integer, ByVal texts As String) As PriroLio.GraphicObjects.GraphicObject

        Dim textGraphic1 As New PriroLio.GraphicObjects.TextGraphic
        Dim mGraphicObj As PriroLio.GraphicObjects.GraphicObject
        ' For an outflow crack, only the first 8 characters are kept, and num is capped so the
        ' centring below measures 8 characters. Remove throws if num is above 8 but texts is
        ' shorter than 8.
        If crackObject(Crac_id).FlowType = enmFlowType.Outflow Then
            If num > 8 Then
                texts = texts.Remove(8, texts.Length - 8)
                num = 8
            End If
        End If
        ' Flow cracks always get this fixed label, but num is not changed, so the centring still
        ' uses the caller's count.
        If crackObject(Crac_id).FlowType = enmFlowType.Flow Then
            texts = "Top  Flow"
        End If

        Dim textFont As Font
        If loc = 1 Then
            If len < wid Then
                textFont = New Font(System.Drawing.FontFamily.GenericMonospace, (len / 4), FontStyle.Bold, GraphicsUnit.Pixel)
            Else
                textFont = New Font(System.Drawing.FontFamily.GenericMonospace, (wid / 4), FontStyle.Bold, GraphicsUnit.Pixel)
            End If


            If len < wid Then

                textGraphic1 = New PriroLio.GraphicObjects.TextGraphic(x + (0.1 * len), y + (0.9 * wid), texts, textFont, Color.WhiteSmoke)
                textGraphic1.Rotation = -90
                mGraphicObj = textGraphic1
                ' Centring subtracts num × SizeInPoints from the side. With wid 100, num 5 and a
                ' 10-point size, the 50 left over is more than 10% of 100, so Y = y + 100 − 25 = y
                ' + 75. When the text leaves 10% or less, the 0.9 anchor stays.
                If (wid - (num * textFont.SizeInPoints)) > (0.1 * wid) Then
                    mGraphicObj.Y = y + wid - ((wid - (num * textFont.SizeInPoints)) / 2)
                Else
                    mGraphicObj.Y = y + (0.9 * wid)
                End If

            Else

                textGraphic1 = New PriroLio.GraphicObjects.TextGraphic(x + (0.1 * len), y + (0.1 * wid), texts, textFont, Color.WhiteSmoke)
                mGraphicObj = textGraphic1
                If (len - (num * textFont.SizeInPoints)) > (0.1 * len) Then
                    mGraphicObj.X = x + ((len - (num * textFont.SizeInPoints)) / 2)
                Else
                    mGraphicObj.X = x + (0.1 * len)
                End If

            End If


        Else

            If len < wid Then
                textFont = New Font(System.Drawing.FontFamily.GenericMonospace, (len / 4), FontStyle.Bold, GraphicsUnit.Pixel)
            Else
                textFont = New Font(System.Drawing.FontFamily.GenericMonospace, (wid / 4), FontStyle.Bold, GraphicsUnit.Pixel)
            End If


            If len < wid Then

                textGraphic1 = New PriroLio.GraphicObjects.TextGraphic(x + (0.1 * len), y + (0.9 * wid), texts, textFont, Color.WhiteSmoke)

                textGraphic1.Rotation = -90
                mGraphicObj = textGraphic1
                ' Outside loc 1, the rotated label is moved to the middle of the short side
                ' instead of 0.1 of it.
                mGraphicObj.X = x + (len / 2)
                If (wid - (num * textFont.SizeInPoints)) > (0.1 * wid) Then
                    mGraphicObj.Y = y + wid - ((wid - (num * textFont.SizeInPoints)) / 2)
                Else
                    mGraphicObj.Y = y + (0.9 * wid)
                End If

            Else

                textGraphic1 = New PriroLio.GraphicObjects.TextGraphic(x + (0.1 * len), y + (0.1 * wid), texts, textFont, Color.WhiteSmoke)
                mGraphicObj = textGraphic1
                If (len - (num * textFont.SizeInPoints)) > (0.1 * len) Then
                    mGraphicObj.X = x + ((len - (num * textFont.SizeInPoints)) / 2)
                Else
                    mGraphicObj.X = x + (0.1 * len)
                End If
                ' Outside loc 1, the horizontal label sits at half the width instead of the 0.1
                ' anchor set in the constructor.
                mGraphicObj.Y = y + (wid / 2)
            End If

        End If
        Return mGraphicObj
    End Function
    ''' <summary>
    ''' Shrinks the crack rectangle inside its cell. It trims 10% off each end of the longer side
    ''' and halves the shorter side. With loc 1, the halved side stays at the original edge. With
    ''' any other loc, it is shifted by half so it fills the far half. For example, len 200, wid 40
    ''' and loc 2 give x + 20, y + 20 and a size of 160 × 20.
    ''' </summary>
    Public Function drawrec_crac(ByVal x As Double, ByVal y As Double, ByVal len As Double, ByVal wid As Double, ByVal clr As System.Drawing.Color, ByVal cnt As Integer, ByVal loc As Integer) As PriroLio.GraphicObjects.GraphicObject
        If loc = 1 Then
            If len > wid Then
                x = x + (0.1 * len)
                len = len - (0.2 * len)
                wid = wid - (0.5 * wid)
            Else
                y = y + (0.1 * wid)
                wid = wid - (0.2 * wid)
                len = len - (0.5 * len)
            End If


        Else
            If len > wid Then
                x = x + (0.1 * len)
                y = y + (0.5 * wid)
                len = len - (0.2 * len)
                wid = wid - (0.5 * wid)
            Else
                y = y + (0.1 * wid)
                x = x + (0.5 * len)
                wid = wid - (0.2 * wid)
                len = len - (0.5 * len)
            End If

        End If
        Dim rectGraphic As New PriroLio.GraphicObjects.RectangleGraphic(x, y, len, wid)

        ' Fill is False, so FillColor has no effect and only the black outline of width line_width
        ' / 10 is drawn.
        rectGraphic.Fill = False
        rectGraphic.FillColor = System.Drawing.Color.Blue
        rectGraphic.LineWidth = line_width / 10
        rectGraphic.LineColor = System.Drawing.Color.Black
        Return rectGraphic
    End Function
    ''' <summary>
    ''' Maps a value from 0 to 1 onto 24 equal bands that run from blue through cyan, green and
    ''' yellow to red. For example, 0.5 (12/24) gives (51, 255, 0). Values outside 0 to 1 match no
    ''' band and return the default Color. Some tests use &lt;=, so a value exactly on those
    ''' boundaries also matches the next band, and the later assignment is the one kept.
    ''' </summary>
    Function getColor(ByVal data As Double) As Color
        If data < (1.0 / 24.0) And data >= 0 Then
            getColor = Color.FromArgb(255, 0, 0, 255)

        End If
        If data < (2.0 / 24.0) And data >= (1.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 43, 255)

        End If
        If data < (3.0 / 24.0) And data >= (2.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 85, 255)

        End If
        If data < (4.0 / 24.0) And data >= (3.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 128, 255)

        End If
        If data < (5.0 / 24.0) And data >= (4.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 170, 255)

        End If
        If data < (6.0 / 24.0) And data >= (5.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 212, 255)

        End If
        If data < (7.0 / 24.0) And data >= (6.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 255, 255)

        End If
        If data < (8.0 / 24.0) And data >= (7.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 255, 204)

        End If
        If data < (9.0 / 24.0) And data >= (8.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 255, 153)

        End If
        If data <= (10.0 / 24.0) And data >= (9.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 255, 102)

        End If
        If data < (11.0 / 24.0) And data >= (10.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 255, 51)

        End If
        If data < (12.0 / 24.0) And data >= (11.0 / 24.0) Then
            getColor = Color.FromArgb(255, 0, 255, 0)

        End If
        If data < (13.0 / 24.0) And data >= (12.0 / 24.0) Then
            getColor = Color.FromArgb(255, 51, 255, 0)

        End If
        If data < (14.0 / 24.0) And data >= (13.0 / 24.0) Then
            getColor = Color.FromArgb(255, 102, 255, 0)

        End If
        If data < (15.0 / 24.0) And data >= (14.0 / 24.0) Then
            getColor = Color.FromArgb(255, 153, 255, 0)

        End If
        If data < (16.0 / 24.0) And data >= (15.0 / 24.0) Then
            getColor = Color.FromArgb(255, 204, 255, 0)

        End If
        If data < (17.0 / 24.0) And data >= (16.0 / 24.0) Then
            getColor = Color.FromArgb(255, 255, 255, 0)

        End If
        If data < (18.0 / 24.0) And data >= (17.0 / 24.0) Then
            getColor = Color.FromArgb(255, 255, 219, 0)

        End If
        If data < (19.0 / 24.0) And data >= (18.0 / 24.0) Then
            getColor = Color.FromArgb(255, 255, 182, 0)

        End If
        If data <= (20.0 / 24.0) And data >= (19.0 / 24.0) Then
            getColor = Color.FromArgb(255, 255, 146, 0)

        End If
        If data <= (21.0 / 24.0) And data >= (20.0 / 24.0) Then
            getColor = Color.FromArgb(255, 255, 109, 0)

        End If
        If data <= (22.0 / 24.0) And data >= (21.0 / 24.0) Then
            getColor = Color.FromArgb(255, 255, 73, 0)

        End If
        If data <= (23.0 / 24.0) And data >= (22.0 / 24.0) Then
            getColor = Color.FromArgb(255, 255, 36, 0)

        End If
        If data <= (24.0 / 24.0) And data >= (23.0 / 24.0) Then
            getColor = Color.FromArgb(255, 255, 0, 0)

        End If


    End Function
#Region " crack Temp"
    ''' <summary>
    ''' Loads crack results from pp-crac-temperature.jou in the simulation folder or the selected
    ''' trial folder. When ArrAllDuctInfo has entries, it also loads pp-crac-temperature1.jou for
    ''' cracks located in ducts. Each line is split on " = ", and the right side is parsed with "."
    ''' as the decimal separator. A missing file shows a message and returns False. On success, it
    ''' fills rtTemp, spTemp and mass_rate on crackObject, then sets glob_min.
    ''' </summary>
    Public Function readCracData() As Boolean
        Dim data_file As String
        Dim data_file1 As String

        Dim regex As New System.Text.RegularExpressions.Regex(" = ")
        Dim sr As StreamReader

        Dim info() As String

        ' A fixed "." separator makes parsing independent of the user's regional settings.
        Dim ci As New Globalization.NumberFormatInfo
        Dim i, j, k As Integer
        ci.NumberDecimalSeparator = "."

        Dim sr1 As StreamReader
        Dim info1() As String
        Dim value As Integer
        Dim crackTemps() As Double
        Dim x As Double

        If ArrAllParaSim.Count > 0 And ParaSimFlag = 1 Then
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                ' Substring(5) drops the first five characters of the combo item, so "Trial3"
                ' gives "3". That is appended to SimName to name the trial folder.
                Dim get_trial As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                data_file = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & (get_trial.ToString) & "\" & "pp-crac-temperature.jou"
            End If
        Else
            data_file = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & "pp-crac-temperature.jou"
        End If

        ' If no trial is selected, data_file stays Nothing. File.Exists then returns False, and
        ' the method stops with the message.
        If File.Exists(data_file) Then

        Else
            MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
            Return False
        End If

        If ArrAllDuctInfo IsNot Nothing Then
            If ArrAllDuctInfo.Count > 0 Then
                If ParaSimFlag = 1 And ArrAllParaSim.Count > 0 Then
                    If cmbParaSimForCV.SelectedIndex <> -1 Then
                        Dim get_trial As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                        data_file1 = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & (get_trial.ToString) & "\" & "pp-crac-temperature1.jou"
                    End If
                Else
                    data_file1 = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & "pp-crac-temperature1.jou"
                End If

                If File.Exists(data_file1) Then
                Else
                    MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
                    Return False
                End If
                sr1 = New StreamReader(data_file1)
            End If
        End If
        sr = New StreamReader(data_file)
        regex = New System.Text.RegularExpressions.Regex(" = ")

        ' ReDim sets the upper bound, so the array has crack_count + 1 slots. The extra slot stays
        ' 0.
        ReDim crackTemps(crack_count)


        ' With no parametric run, or with Trial0 selected, every flagged crack is read in
        ' crackObject order.
        If (ParaSimFlag = 0 Or cmbParaSimForCV.SelectedItem = "Trial0") Then
            For i = 0 To crack_count - 1
                If crackObject(i).flag = True Then
                    If crackObject(i).CrackStatus = 0 Then
                        If crackObject(i).Ductflag = enmOrifice.IsLocatedInPrimaryGraphic Then
                            ' Each crack in the primary graphic uses four lines of the first file:
                            ' rtTemp, spTemp, one skipped line, then mass_rate. The two
                            ' temperatures are passed through returntoFah and rounded to 2 places.
                            info = System.Text.RegularExpressions.Regex.Split(sr.ReadLine, " = ")

                            crackObject(i).rtTemp = Convert.ToDouble(info(1), ci)
                            info = System.Text.RegularExpressions.Regex.Split(sr.ReadLine, " = ")
                            crackObject(i).spTemp = Convert.ToDouble(info(1), ci)

                            crackObject(i).rtTemp = Math.Round(returntoFah(crackObject(i).rtTemp), 2)
                            crackObject(i).spTemp = Math.Round(returntoFah(crackObject(i).spTemp), 2)

                            crackTemps(i) = crackObject(i).spTemp
                            sr.ReadLine()
                            info = System.Text.RegularExpressions.Regex.Split(sr.ReadLine, " = ")
                            crackObject(i).mass_rate = Convert.ToDouble(info(1), ci)
                        Else
                            ' A duct crack takes rtTemp from one line of the second file and then
                            ' skips three more lines, four in all. Its spTemp and mass_rate come
                            ' from the InlineCrackInfoVO whose CrackName equals the crack's name,
                            ' and if several match, the last one wins. If none matches, spTemp is
                            ' whatever value it already had.
                            If ArrAllDuctInfo IsNot Nothing Then
                                info1 = System.Text.RegularExpressions.Regex.Split(sr1.ReadLine, " = ")
                                crackObject(i).rtTemp = Convert.ToDouble(info1(1), ci)
                                crackObject(i).rtTemp = Math.Round(returntoFah(crackObject(i).rtTemp), 2)
                                For j = 0 To ArrAllDuctInfo.Count - 1
                                    Dim ductVO As New MainDuctVO
                                    ductVO = ArrAllDuctInfo.Item(j)
                                    If ductVO IsNot Nothing Then
                                        If ductVO.ArrInlineCrackInfo IsNot Nothing Then
                                            For k = 0 To ductVO.ArrInlineCrackInfo.Count - 1
                                                Dim inlinecrackVO As New InlineCrackInfoVO
                                                inlinecrackVO = ductVO.ArrInlineCrackInfo.Item(k)
                                                If inlinecrackVO.CrackName = crackObject(i).name Then
                                                    crackObject(i).mass_rate = inlinecrackVO.FlowRate
                                                    crackObject(i).spTemp = inlinecrackVO.Temprature
                                                    crackObject(i).spTemp = Math.Round(returntoFah(crackObject(i).spTemp), 2)
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                                crackTemps(i) = crackObject(i).spTemp
                                sr1.ReadLine()
                                sr1.ReadLine()
                                sr1.ReadLine()
                            End If
                        End If
                    Else
                        ' A crack whose CrackStatus is nonzero is zeroed and consumes no lines.
                        ' Unflagged cracks are skipped entirely and also read nothing.
                        crackObject(i).rtTemp = 0
                        crackObject(i).spTemp = 0
                        crackObject(i).mass_rate = 0
                        crackTemps(i) = 0.0
                    End If
                End If
            Next

        Else

            ' For trial N, item N − 1 of ArrAllParaSim gives the names of the cracks taking part.
            ' Every crack is zeroed first, and lines are read only for listed cracks, in
            ' crackObject order. Any exception leaves the values read so far and is swallowed, so
            ' the method still returns True.
            Try

                Dim markercnt As Integer
                Dim objParaSim As New ParaSimVO
                Dim arrCracks As New ArrayList
                Dim cmb_text As String
                Dim cmb_index As Integer

                'load from arrayallparasim
                cmb_text = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                cmb_index = cmb_text
                objParaSim = ArrAllParaSim.Item(cmb_index - 1)
                arrCracks = objParaSim.ArrCracks

                For i = 0 To crack_count - 1
                    crackObject(i).rtTemp = 0
                    crackObject(i).spTemp = 0
                    crackObject(i).mass_rate = 0
                    crackTemps(i) = 0.0

                    For markercnt = 0 To arrCracks.Count - 1
                        If arrCracks.Item(markercnt).ToString = crackObject(i).name Then
                            If crackObject(i).flag = True Then
                                If crackObject(i).CrackStatus = 0 Then
                                    If crackObject(i).Ductflag = enmOrifice.IsLocatedInPrimaryGraphic Then
                                        info = System.Text.RegularExpressions.Regex.Split(sr.ReadLine, " = ")

                                        crackObject(i).rtTemp = Convert.ToDouble(info(1), ci)
                                        info = System.Text.RegularExpressions.Regex.Split(sr.ReadLine, " = ")
                                        crackObject(i).spTemp = Convert.ToDouble(info(1), ci)

                                        crackObject(i).rtTemp = Math.Round(returntoFah(crackObject(i).rtTemp), 2)
                                        crackObject(i).spTemp = Math.Round(returntoFah(crackObject(i).spTemp), 2)

                                        crackTemps(i) = crackObject(i).spTemp
                                        sr.ReadLine()
                                        info = System.Text.RegularExpressions.Regex.Split(sr.ReadLine, " = ")
                                        crackObject(i).mass_rate = Convert.ToDouble(info(1), ci)
                                    Else
                                        If ArrAllDuctInfo IsNot Nothing Then
                                            info1 = System.Text.RegularExpressions.Regex.Split(sr1.ReadLine, " = ")
                                            crackObject(i).rtTemp = Convert.ToDouble(info1(1), ci)
                                            crackObject(i).rtTemp = Math.Round(returntoFah(crackObject(i).rtTemp), 2)
                                            For j = 0 To ArrAllDuctInfo.Count - 1
                                                Dim ductVO As New MainDuctVO
                                                ductVO = ArrAllDuctInfo.Item(j)
                                                If ductVO IsNot Nothing Then
                                                    If ductVO.ArrInlineCrackInfo IsNot Nothing Then
                                                        For k = 0 To ductVO.ArrInlineCrackInfo.Count - 1
                                                            Dim inlinecrackVO As New InlineCrackInfoVO
                                                            inlinecrackVO = ductVO.ArrInlineCrackInfo.Item(k)
                                                            If inlinecrackVO.CrackName = crackObject(i).name Then
                                                                crackObject(i).mass_rate = inlinecrackVO.FlowRate
                                                                crackObject(i).spTemp = inlinecrackVO.Temprature
                                                                crackObject(i).spTemp = Math.Round(returntoFah(crackObject(i).spTemp), 2)
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            Next
                                            crackTemps(i) = crackObject(i).spTemp
                                            sr1.ReadLine()
                                            sr1.ReadLine()
                                            sr1.ReadLine()
                                        End If
                                    End If
                                Else
                                    crackObject(i).rtTemp = 0
                                    crackObject(i).spTemp = 0
                                    crackObject(i).mass_rate = 0
                                    crackTemps(i) = 0.0
                                End If
                            End If
                            ' The search stops at the first matching name, so a name listed twice
                            ' does not consume its lines twice.
                            Exit For
                        End If
                    Next

                Next

            Catch ex As Exception
            End Try

        End If

        sr.Close()

        If ArrAllDuctInfo IsNot Nothing Then
            If ArrAllDuctInfo.Count > 0 Then sr1.Close()
        End If

        ' After the ascending sort, slot i holds the i-th smallest value and is checked against
        ' crackObject(i).flag. For example, sorted values 0, 0, 64.5, 70.2 with every flag True
        ' give x = 64.5.
        Array.Sort(crackTemps)

        For i = 0 To crack_count - 1
            If crackObject(i).flag = True Then
                If crackTemps(i) <> 0.0 Then
                    x = crackTemps(i)
                    Exit For
                End If
            End If
        Next
        ' x stays 0 when no nonzero value is found.
        glob_min = x

        Return True

    End Function

#End Region
    ''' <summary>
    ''' Reads pp-pdu-temp.jou from the simulation folder. The trial folder is used only when
    ''' ArrAllParaSim has more than one entry, a stricter test than in readCracData. A missing file
    ''' returns False without a message. Each flagged block with loc 3 uses four lines: in_temp,
    ''' out_temp, bl_cfm, then one skipped line. The temperatures are passed through returntoFah and
    ''' rounded to 2 places.
    ''' </summary>
    Function readPDUData() As Boolean
        Dim data_file As String

        Dim i As Integer
        Dim ci As New Globalization.NumberFormatInfo
        ci.NumberDecimalSeparator = "."

        Dim sr1 As StreamReader
        Dim regex As System.Text.RegularExpressions.Regex

        Dim info() As String

        If ArrAllParaSim.Count > 1 And ParaSimFlag = 1 Then
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                Dim get_trial As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                data_file = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & (get_trial.ToString) & "\" & "pp-pdu-temp.jou"
            End If
        Else
            data_file = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & "pp-pdu-temp.jou"
        End If
        If File.Exists(data_file) Then

        Else
            Return False
        End If

        sr1 = New StreamReader(data_file)

        regex = New System.Text.RegularExpressions.Regex(" = ")

        Dim blockTemps() As Double
        ReDim blockTemps(block_count)

        For i = 0 To block_count - 1
            If blockObject(i).flag = True Then
                If blockObject(i).loc = 3 Then

                    info = System.Text.RegularExpressions.Regex.Split(sr1.ReadLine, " = ")
                    blockObject(i).in_temp = Convert.ToDouble(info(1), ci)

                    info = System.Text.RegularExpressions.Regex.Split(sr1.ReadLine, " = ")
                    blockObject(i).out_temp = Convert.ToDouble(info(1), ci)

                    blockObject(i).in_temp = Math.Round(returntoFah(blockObject(i).in_temp), 2)
                    blockObject(i).out_temp = Math.Round(returntoFah(blockObject(i).out_temp), 2)

                    info = System.Text.RegularExpressions.Regex.Split(sr1.ReadLine, " = ")
                    blockObject(i).bl_cfm = Convert.ToDouble(info(1), ci)
                    sr1.ReadLine()

                Else
                    ' Flagged blocks at any other loc are zeroed and read no lines, so the file
                    ' must hold entries for the loc 3 blocks only, in blockObject order.
                    blockObject(i).in_temp = 0
                    blockObject(i).out_temp = 0
                    blockObject(i).bl_cfm = 0
                End If
            End If
        Next

        sr1.Close()


        Return True

    End Function

End Class
