' Collects remote-simulation credentials and a simulation name, checks that name against the
' projects already on the service, moves the generated model and script files into a run folder
' under SimLoc, and submits the job. The apply handler drives the sequence: checkSimname cleans
' the name, findDir and createDir seed the local settings folders, and rsf.Login and
' GetProjectList detect name clashes, with newSimName and lastCheck asking for a new name.
' runModel then moves the files into place, and temprun builds the journal list and calls
' StartSimulation. The steps share state through SimUserModule fields, simRunFolder, temp_path and
' the process current directory, which runModel and temprun both change and the handler restores
' around temprun. A second login afterwards reads the CPU-hour balance, and the form then closes
' with a Cancel result, while StartSimUsingBackWorker offers an array-driven submission that
' SimBackgroundWorker_DoWork marshals onto the UI thread.
Imports System.Text.RegularExpressions
Imports Welvoro.RSFLib
Imports Microsoft.Win32
Imports System.IO

Public Class StartSimulationForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Progress window shown during login and upload. A closed non-modal WinForms form is disposed
    ''' and cannot be shown again, so each path that closes it assigns a fresh SimProgressForm
    ''' before the next Show.
    ''' </summary>
    Dim frmw As New SimProgressForm

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        objdelStartSim = New delStartSim(AddressOf StartSimUsingBackWorker)
    End Sub

    Public objdelStartSim As delStartSim = Nothing

    ''' <summary>
    ''' 1 selects parametric mode in both runModel and temprun; any other value stages and uploads a
    ''' single model and para.py pair.
    ''' </summary>
    Private m_ParaSimFlag As Integer
    ''' <summary>
    ''' Inclusive last index of the parametric set, not a count: a value of 2 makes runModel and
    ''' temprun handle the indices 0, 1 and 2, three pairs in all.
    ''' </summary>
    Private m_ParaSimCount As Integer
    Private m_RBTFlag As Integer

    Public Property ParaSimFlag() As Integer
        Get
            Return m_ParaSimFlag
        End Get
        Set(ByVal value As Integer)
            m_ParaSimFlag = value
        End Set
    End Property

    Public Property ParaSimCount() As Integer
        Get
            Return m_ParaSimCount
        End Get
        Set(ByVal value As Integer)
            m_ParaSimCount = value
        End Set
    End Property

    Public Property RBTFlag() As Integer
        Get
            Return m_RBTFlag
        End Get
        Set(ByVal value As Integer)
            m_RBTFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Scratch path for each existence check in temprun; it only ever holds the last path tested.
    ''' </summary>
    Dim temp_file As String
    ''' <summary>
    ''' Set by temprun to SimLoc\SimName\ with a trailing backslash, and read again by
    ''' StartSimUsingBackWorker when it deletes files, so it has a value only after temprun has run.
    ''' </summary>
    Dim temp_path As String


    ''' <summary>
    ''' Replaces each listed character in the shared simulation name with an underscore, one Replace
    ''' per character, so "run 1(a)" becomes "run_1_a_". The result becomes a folder name under
    ''' SimLoc and the name compared with remote project names. Letters, digits, dots, hyphens and
    ''' commas pass through unchanged.
    ''' </summary>
    Sub checkSimname()
        SimUserModule.SimName = SimUserModule.SimName.Replace("%", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace(" ", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("&", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("!", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("`", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("$", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("*", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("(", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace(")", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("{", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("}", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("[", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("]", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("/", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("\", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("|", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace(";", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("'", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("""", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("<", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace(">", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("?", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("+", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("#", "_")
        SimUserModule.SimName = SimUserModule.SimName.Replace("=", "_")
    End Sub


    ''' <summary>
    ''' Handles Apply in three branches chosen by the local state: the run folder exists and holds
    ''' the tpstr .msh file, the folder exists without it, or the folder does not exist. Each branch
    ''' logs in, lists the remote projects and resolves a name clash before the shared upload step
    ''' runs temprun, logs in again and reports the balance. The current directory is captured first
    ''' so that it can be restored after runModel and temprun change it.
    ''' </summary>
    Sub aaplyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aaplyBttn.Click

        ' Disabled so that clicks processed during the DoEvents calls below cannot start a second
        ' run; the exit paths below enable it again.
        aaplyBttn.Enabled = False
        Dim arrayProjectList As New ArrayList
        Dim simflag As Boolean = True
        Dim ProjectID As String
        Dim URL As String
        ' The RSFLib_URL environment variable overrides the service endpoint; an unset or empty
        ' variable falls back to the built-in address.
        URL = Environ("RSFLib_URL")
        If String.IsNullOrEmpty(URL) Then
            URL = "https://rsolve.fluent.com/fluent/services/MsgApi"
        End If
        Dim rsf As New FluentRsfInterface
        Dim orig As Boolean = True
        Cursor = Cursors.WaitCursor
        SimUserModule.userName = userName.Text
        SimUserModule.userPasswd = userPasswd.Text
        SimUserModule.SimName = SimName.Text
        ' checkSimname works on the name read from the SimName text box.
        checkSimname()
        ' simRunFolder is the run folder that runModel fills. For example, SimLoc job-1 and SimName
        ' simulation-1 give job-1\simulation-1. SimLoc is relative, so it resolves against the
        ' current directory.
        simRunFolder = SimUserModule.SimLoc & "\" & SimUserModule.SimName
        ' Starting directory, restored before and after temprun because SimLoc is relative and
        ' both runModel and temprun change the current directory.
        Dim directoryname As String = System.IO.Directory.GetCurrentDirectory
        Dim d As String = directoryname


        Dim dire As String
        dire = findDir()


        Dim dirCreated As Boolean
        ' On first use createDir creates CoolSim_Files under the working directory and copies the
        ' default folders into it; if CoolSim_Files already exists it changes nothing.
        dirCreated = createDir(dire)
        d = dire & "\CoolSim_Files\CoolSim_Def"
        ' coolSimSetFolder is shared state that other parts of the program read; only the
        ' assignment is made here.
        coolSimSetFolder = dire & "\CoolSim_Files\CoolSim_Set"
        Dim simfilesflag As Boolean
        ' Branch one: the run folder already exists. The .msh check below decides whether the
        ' files in it are uploaded as they are or runModel stages new ones.
        If (System.IO.Directory.Exists(SimUserModule.SimLoc & "\" & SimUserModule.SimName)) Then
            Dim constantpropertiesfilename As String
            constantpropertiesfilename = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & tpstr & ".msh"
            If (System.IO.File.Exists(constantpropertiesfilename)) Then
                Me.Cursor = Cursors.WaitCursor
                frmw.Label1.Text = "        Connecting to Remote Simulation Facility"
                frmw.Show()
                frmw.BringToFront()
                frmw.Refresh()
                Application.DoEvents()
                Dim response As String
                ' Login returns a session string used by the later calls, or the sentinels
                ' "connectionerror" or "loginerror", or Nothing. Each case shows a message and
                ' returns. In VB a Nothing string compares equal to "", so it fails both sentinel
                ' tests and reaches the Is Nothing test.
                response = rsf.Login(SimUserModule.userName, SimUserModule.userPasswd, URL)
                If response = "connectionerror" Then
                    MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
                    frmw.Close()
                    ' With LoginFlag at 1 a failed login clears the stored credentials, so
                    ' Form11_Load shows empty boxes the next time the form opens.
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    restoreApplyState()
                    Return
                End If
                If response = "loginerror" Then
                    MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
                    frmw.Close()
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    restoreApplyState()
                    Return
                End If
                If response Is Nothing Then
                    MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
                    frmw.Close()
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    restoreApplyState()
                    Return
                End If

                Try
                    Application.DoEvents()
                    ' Any exception from listing or sorting is caught below and reported as a
                    ' general connection problem, since the login itself succeeded by this point.
                    arrayProjectList = rsf.GetProjectList(response, orig)
                    Application.DoEvents()
                    arrayProjectList.Sort()
                Catch ex As Exception
                    frmw.Close()
                    frmw = New SimProgressForm
                    Dim linebreak As String
                    Dim mgs As String
                    linebreak = vbCrLf
                    mgs = "Connection to RSF is not established. Please check the following and try again:" & linebreak
                    mgs += "1. Your Internet Connection" & linebreak
                    mgs += "2. Your Internet Proxy Settings" & linebreak
                    mgs += "3. Your RSF Username and Password" & linebreak
                    MsgBox(mgs, MsgBoxStyle.Information, "CoolSim")
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    aaplyBttn.Enabled = True
                    Cursor = Cursors.Default
                    Return
                End Try

                Cursor = Cursors.Default
                If Not arrayProjectList Is Nothing Then
                    Dim commaSplit As Regex = New Regex(",")
                    Dim matches() As String
                    Dim i As Integer
                    ' Upper bound of the scan; an empty list gives -1, so the loop body never runs
                    ' and simflag keeps its initial True.
                    Dim total_proj_number As Integer = arrayProjectList.Count - 1
                    For i = 0 To total_proj_number
                        Application.DoEvents()
                        ' Only the text before the first comma is compared with the name:
                        ' "alpha,beta" splits into {"alpha","beta"} and matches(0) is "alpha".
                        matches = commaSplit.Split(CStr(arrayProjectList.Item(i)))
                        If matches(0) = SimUserModule.SimName Then
                            frmw.Close()
                            frmw = New SimProgressForm
                            MsgBox("Another Simulation with this name exists, please provide a different Simulation Name")
                            ' newSimName asks for another name and rechecks it with lastCheck. On
                            ' success SimName has changed, so simRunFolder is rebuilt before
                            ' runModel. If no entry matches, runModel is not called in this branch
                            ' and the files already in the folder are uploaded as they are.
                            If newSimName(arrayProjectList) Then
                                simRunFolder = SimUserModule.SimLoc & "\" & SimUserModule.SimName
                                simfilesflag = runModel()
                                If simfilesflag Then
                                    simflag = True
                                    Exit For
                                End If
                                simflag = False
                                Exit For
                            Else
                                aaplyBttn.Enabled = True
                                Return
                            End If
                        End If
                    Next
                End If
            Else
                Me.Cursor = Cursors.WaitCursor
                frmw.Label1.Text = "        Connecting to Remote Simulation Facility"
                frmw.Show()
                frmw.BringToFront()
                frmw.Refresh()
                ' Branch two: the folder exists but holds no .msh file, so runModel is called once
                ' after the scan, whether or not the name changed.
                Dim response As String
                response = rsf.Login(SimUserModule.userName, SimUserModule.userPasswd, URL)
                If response = "connectionerror" Then
                    MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
                    frmw.Close()
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    restoreApplyState()
                    Return
                End If
                If response = "loginerror" Then
                    MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
                    frmw.Close()
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    restoreApplyState()
                    Return
                End If
                If response Is Nothing Then
                    MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
                    frmw.Close()
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    restoreApplyState()
                    Return
                End If

                Try
                    arrayProjectList = rsf.GetProjectList(response, orig)
                    arrayProjectList.Sort()
                Catch ex As Exception
                    frmw.Close()
                    frmw = New SimProgressForm
                    Dim linebreak As String
                    Dim mgs As String
                    linebreak = vbCrLf
                    mgs = "Connection to RSF is not established. Please check the following and try again:" & linebreak
                    mgs += "1. Your Internet Connection" & linebreak
                    mgs += "2. Your Internet Proxy Settings" & linebreak
                    mgs += "3. Your RSF Username and Password" & linebreak
                    MsgBox(mgs, MsgBoxStyle.Information, "CoolSim")
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    aaplyBttn.Enabled = True
                    Cursor = Cursors.Default
                    Return
                End Try

                Cursor = Cursors.Default
                If Not arrayProjectList Is Nothing Then
                    Dim commaSplit As Regex = New Regex(",")
                    Dim matches() As String
                    Dim i As Integer
                    For i = 0 To arrayProjectList.Count - 1
                        matches = commaSplit.Split(CStr(arrayProjectList.Item(i)))
                        If matches(0) = SimUserModule.SimName Then
                            frmw.Close()
                            frmw = New SimProgressForm
                            MsgBox("Another Simulation with this name exists, please provide a different Simulation Name")
                            If newSimName(arrayProjectList) Then
                                simRunFolder = SimUserModule.SimLoc & "\" & SimUserModule.SimName
                                simflag = True
                                Exit For
                            Else
                                aaplyBttn.Enabled = True
                                Return
                            End If
                        End If
                    Next
                End If
                ' simflag is still True here unless a path above returned early, so runModel
                ' stages files into the possibly renamed run folder.
                If simflag = True Then
                    simfilesflag = runModel()
                    If simfilesflag Then

                        simflag = True
                    Else
                        simflag = False
                    End If
                End If
            End If
        Else

            Me.Cursor = Cursors.WaitCursor
            frmw.Label1.Text = "        Connecting to Remote Simulation Facility"
            frmw.Show()
            frmw.BringToFront()
            frmw.Refresh()
            ' Branch three: no run folder yet; runModel creates it when it moves the files.
            Dim response As String
            response = rsf.Login(SimUserModule.userName, SimUserModule.userPasswd, URL)
            If response = "connectionerror" Then
                MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
                frmw.Close()
                If LoginFlag = 1 Then
                    SimUserModule.userName = ""
                    SimUserModule.userPasswd = ""
                End If
                restoreApplyState()
                Return
            End If
            If response = "loginerror" Then
                MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
                frmw.Close()
                If LoginFlag = 1 Then
                    SimUserModule.userName = ""
                    SimUserModule.userPasswd = ""
                End If
                restoreApplyState()
                Return
            End If
            If response Is Nothing Then
                MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
                frmw.Close()
                If LoginFlag = 1 Then
                    SimUserModule.userName = ""
                    SimUserModule.userPasswd = ""
                End If
                restoreApplyState()
                Return
            End If

            Try
                arrayProjectList = rsf.GetProjectList(response, orig)
                arrayProjectList.Sort()
            Catch ex As Exception
                frmw.Close()
                frmw = New SimProgressForm
                Dim linebreak As String
                Dim mgs As String
                linebreak = vbCrLf
                mgs = "Connection to RSF is not established. Please check the following and try again:" & linebreak
                mgs += "1. Your Internet Connection" & linebreak
                mgs += "2. Your Internet Proxy Settings" & linebreak
                mgs += "3. Your RSF Username and Password" & linebreak
                MsgBox(mgs, MsgBoxStyle.Information, "CoolSim")
                If LoginFlag = 1 Then
                    SimUserModule.userName = ""
                    SimUserModule.userPasswd = ""
                End If
                aaplyBttn.Enabled = True
                Cursor = Cursors.Default
                Return
            End Try

            Cursor = Cursors.Default
            If Not arrayProjectList Is Nothing Then
                Dim commaSplit As Regex = New Regex(",")
                Dim matches() As String
                Dim i As Integer
                Dim noOfRec As Integer = arrayProjectList.Count - 1
                For i = 0 To noOfRec
                    matches = commaSplit.Split(CStr(arrayProjectList.Item(i)))
                    If matches(0) = SimUserModule.SimName Then
                        frmw.Close()
                        frmw = New SimProgressForm
                        MsgBox("Another Simulation with this name exists, please provide a different Simulation Name")
                        If newSimName(arrayProjectList) Then
                            simRunFolder = SimUserModule.SimLoc & "\" & SimUserModule.SimName
                            simflag = True
                            Exit For
                        Else
                            aaplyBttn.Enabled = True
                            Return
                        End If
                    Else
                        simflag = True
                    End If
                Next
            End If
            ' Apart from the early returns, control reaches here with simflag True, so runModel
            ' creates the folder and moves the generated files.
            If simflag = True Then
                Dim simmodelflag As Boolean
                simmodelflag = runModel()
                If simmodelflag Then
                    simflag = True
                Else
                    simflag = False
                End If
            End If
        End If


        ' Upload phase, reached with simflag True: temprun submits the job, then a fresh login
        ' reads the account balance.
        If simflag Then

            Me.Refresh()
            frmw.Label1.Text = "        Uploading the Simulation Files"
            frmw.Show()
            frmw.BringToFront()
            frmw.Refresh()
            Cursor = Cursors.WaitCursor
            ' Restores the starting directory because runModel left the current directory inside
            ' the run folder, and temprun builds its paths from the relative SimLoc.
            System.IO.Directory.SetCurrentDirectory(directoryname)
            If temprun() Then
                ' temprun leaves the current directory at the parent of the run folder, so it is
                ' restored again here.
                System.IO.Directory.SetCurrentDirectory(directoryname)
                frmw.Close()
                frmw = New SimProgressForm

                Me.Refresh()
                Cursor = Cursors.Default
                aaplyBttn.Enabled = True
                Dim response2 As String
                ' A second session, used only for the balance. A failure here shows a message and
                ' returns, but the job has already been submitted.
                response2 = rsf.Login(SimUserModule.userName, SimUserModule.userPasswd, URL)
                If response2 = "connectionerror" Then
                    MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    Return
                End If
                If response2 = "loginerror" Then
                    MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    Return
                End If
                If response2 Is Nothing Then
                    MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
                    If LoginFlag = 1 Then
                        SimUserModule.userName = ""
                        SimUserModule.userPasswd = ""
                    End If
                    Return
                End If
                Dim cpubal As Double
                ' Rounded to one decimal before the test: 9.96 and 10.04 both become 10.0 and give
                ' the low-balance warning, while 10.06 becomes 10.1 and gives the completion
                ' message.
                cpubal = Math.Round(rsf.GetAccountBalance(response2), 1)
                If cpubal <= 10 Then
                    MsgBox("You have " & CStr(cpubal) & " CPU hours available for this analysis.", MsgBoxStyle.Exclamation, "CoolSim")
                Else
                    MsgBox("You can now close the application. You will receive a Cooling Audit Report after completion of analysis.", MsgBoxStyle.Information, "CoolSim")
                End If
                dis_mode2 = 1
                ' Reuses the Cancel handler to set DialogResult, which closes the form when it was
                ' shown modally.
                cancelBttn_Click(sender, e)
            Else
                frmw.Close()
                frmw = New SimProgressForm

                Me.Refresh()
                Cursor = Cursors.Default
                aaplyBttn.Enabled = True
            End If
        Else
            Cursor = Cursors.Default
            aaplyBttn.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Writes two lines, ParaSimCount and then SimName, to a file named "Parametric" appended
    ''' directly to filepath, so "jobs\sim1\" gives "jobs\sim1\Parametric". FileMode.Create
    ''' overwrites an existing file. temprun then moves it by the lowercase name, which matches on
    ''' the case-insensitive Windows file system.
    ''' </summary>
    Sub GenrateOutFile(ByVal filepath As String)
        filepath = filepath & "Parametric"
        Dim objFileStreamW As New FileStream(filepath, FileMode.Create)
        Dim objStreamW As New StreamWriter(objFileStreamW)
        objStreamW.WriteLine(ParaSimCount)
        objStreamW.WriteLine(SimUserModule.SimName)
        objStreamW.Close()
        objFileStreamW.Close()
    End Sub

    ''' <summary>
    ''' Shows SimNameForm modally and returns False if it is dismissed without OK. Only spaces are
    ''' replaced in the entered name, not the full set that checkSimname handles. SimName is written
    ''' before lastCheck runs, so the shared name changes even when the check then fails. lastCheck
    ''' and newSimName call each other, prompting again for each clash until a name passes or the
    ''' user cancels.
    ''' </summary>
    Function newSimName(ByVal arrayProjectNames As ArrayList) As Boolean
        Dim newname As SimNameForm
        newname = New SimNameForm
        If newname.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim nm As String
            nm = newname.simName.Text
            nm = nm.Replace(" ", "_")
            SimUserModule.SimName = nm
            If lastCheck(nm, arrayProjectNames) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shared exit for the login failures: a fresh progress form replaces the closed one, and the
    ''' button and cursor are reset for another attempt.
    ''' </summary>
    Private Sub restoreApplyState()
        frmw = New SimProgressForm
        aaplyBttn.Enabled = True
        Cursor = Cursors.Default
    End Sub

    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        DialogResult = DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Stages the generated files in simRunFolder, creating the folder if needed, and leaves the
    ''' current directory inside it. File.Move throws if a source is missing or the destination
    ''' already exists. Deleting a leftover para.py first lets the single-run move succeed when an
    ''' earlier run left one behind, but an existing model file still makes it throw.
    ''' </summary>
    Function runModel() As Boolean
        Me.Refresh()
        Me.Refresh()
        Dim myProcessStartInfo As New ProcessStartInfo
        myProcessStartInfo.FileName = AppDir & "\new_gambit.bat"
        myProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Dim d2 As String
        d2 = simRunFolder
        Dim dir_file As String
        dir_file = d2
        If System.IO.File.Exists(d2 & "\para.py") = True Then
            System.IO.File.Delete(d2 & "\para.py")
        End If
        If System.IO.Directory.Exists(d2) = False Then
            System.IO.Directory.CreateDirectory(d2)
        End If
        ' With ParaSimFlag 1 and ParaSimCount 0 only the index-0 pair is moved.
        If ParaSimFlag = 1 Then
            ' A negative ParaSimCount with the flag at 1 moves nothing and leaves the current
            ' directory unchanged.
            If ParaSimCount >= 0 Then
                Dim f As Integer
                For f = 0 To ParaSimCount
                    ' The index is appended to the source names and to the destinations: for index
                    ' 2, fname1 & "2" goes to model2 and fname2 & "2" goes to para2.py.
                    System.IO.File.Move(fname1 & f.ToString, d2 & "\model" & f.ToString)
                    System.IO.File.Move(fname2 & f.ToString, d2 & "\para" & f.ToString & ".py")
                Next
                System.IO.Directory.SetCurrentDirectory(d2)
            End If
        Else
            System.IO.File.Move(fname1, d2 & "\model")
            System.IO.File.Move(fname2, d2 & "\para.py")
            ' SimLoc is a relative path, so after this change later relative paths resolve inside
            ' the run folder until the apply handler restores its starting directory.
            System.IO.Directory.SetCurrentDirectory(d2)
        End If
        Return True

    End Function

    ''' <summary>
    ''' Builds the job description for the remote service, collects the staged files into a
    ''' SortedList of journal entries, logs in and submits the job synchronously, then removes the
    ''' uploaded model and problem files. Queue, solver, script and arguments are fixed strings,
    ''' with the script switched to script1.csh in parametric mode. Login failures clear the stored
    ''' credentials whatever the value of LoginFlag and return False.
    ''' </summary>
    Function temprun() As Boolean
        Dim URL As String
        URL = Environ("RSFLib_URL")
        If String.IsNullOrEmpty(URL) Then
            URL = "https://rsolve.fluent.com/fluent/services/MsgApi"
        End If

        Dim Queue As String
        Dim Script As String
        Dim SolverProgram As String
        Dim Dimension As String
        Dim Directory As String
        Dim InitialArgs As String
        Dim JournalFilesList As New SortedList

        Queue = "rsf_normal"
        SolverProgram = "coolsim317_test"
        Script = "run.csh"
        InitialArgs = ";--s=100000;--cl= -h10000000"
        Dimension = "3d"
        ' Directory and temp_path both end with a backslash, so file names are appended directly:
        ' SimLoc "jobs" and name "sim1" give "jobs\sim1\para.py".
        Directory = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\"
        Dim templocation As String
        templocation = "$COOL_PRE_ROOT/CoolSim317_test"
        Dim temp_arg_values As String
        temp_arg_values = templocation & "/"
        temp_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\"

        If ParaSimFlag = 1 And ParaSimCount >= 0 Then
            Dim p As Integer
            Dim jrf_count As Integer
            ' Keys in parametric mode start at "Journal File4". Each index takes two numbers, para
            ' first and then model, so ParaSimCount 1 gives File4 para0.py, File5 model0, File6
            ' para1.py, File7 model1, and then File8 parametric.out. A missing file only drops its
            ' key, because the counter still advances.
            jrf_count = 3
            Dim f1 As String
            Dim f2 As String
            Script = "script1.csh"
            For p = 0 To ParaSimCount
                f1 = "para" & p.ToString & ".py"
                f2 = "model" & p.ToString
                temp_file = temp_path & f1
                If System.IO.File.Exists(temp_file) Then
                    ' SortedList orders its keys as strings, so once the numbers reach two digits
                    ' "Journal File10" sorts ahead of "Journal File4".
                    JournalFilesList.Add("Journal File" & (jrf_count + 1).ToString, f1)
                End If
                temp_file = temp_path & f2
                If System.IO.File.Exists(temp_file) Then
                    JournalFilesList.Add("Journal File" & (jrf_count + 2).ToString, f2)
                End If
                jrf_count = (jrf_count + 2)
            Next
            ' Writes the index count and name file, then renames it to parametric.out so that it
            ' can be listed after the per-index files.
            Call GenrateOutFile(temp_path)
            File.Move(temp_path & "parametric", temp_path & "\parametric.out")
            temp_file = temp_path & "parametric.out"
            If File.Exists(temp_file) Then
                JournalFilesList.Add("Journal File" & (jrf_count + 1).ToString, "parametric.out")
            End If
        Else
            ' Single-run mode uses the fixed keys "Journal File1" for para.py and "Journal File2"
            ' for model, adding each one only if its file exists.
            temp_file = temp_path & "para.py"
            If System.IO.File.Exists(temp_file) Then
                JournalFilesList.Add("Journal File1", "para.py")
            End If
            temp_file = temp_path & "model"
            If System.IO.File.Exists(temp_file) Then
                JournalFilesList.Add("Journal File2", "model")
            End If
        End If
        Dim rsf As New FluentRsfInterface
        Dim response As String
        response = rsf.Login(SimUserModule.userName, SimUserModule.userPasswd, URL)
        If response = "connectionerror" Then
            MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
            SimUserModule.userName = ""
            SimUserModule.userPasswd = ""
            Return False
        End If
        If response = "loginerror" Then
            MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
            SimUserModule.userName = ""
            SimUserModule.userPasswd = ""
            Return False
        End If
        If response Is Nothing Then
            MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
            SimUserModule.userName = ""
            SimUserModule.userPasswd = ""
            Return False
        End If
        Dim projectId As Integer
        ' Laid out in the index order that StartSimUsingBackWorker reads: session, name, queue,
        ' script, solver, directory, two journal key/file pairs, arguments, the interactive flag,
        ' dimension and extra arguments. Slot 14 stays Nothing.
        Dim obj(14) As Object
        obj(0) = response
        obj(1) = SimUserModule.SimName
        obj(2) = Queue
        obj(3) = Script
        obj(4) = SolverProgram
        obj(5) = Directory
        obj(6) = "Journal File1"
        obj(7) = "para.py"
        obj(8) = "Journal File2"
        obj(9) = "model"
        obj(10) = InitialArgs
        obj(11) = 1
        obj(12) = Dimension
        obj(13) = temp_arg_values
        'Noninteractive
        projectId = rsf.StartSimulation(response, SimUserModule.SimName, Queue, Script, SolverProgram, Directory, JournalFilesList, InitialArgs, 1, Dimension, temp_arg_values)


        'For non-interactive Remove the model and problem files  

        If System.IO.File.Exists(temp_path & "\model") = True Then
            System.IO.File.Delete(temp_path & "\model")
        End If
        If System.IO.File.Exists(temp_path & "\problem") = True Then
            System.IO.File.Delete(temp_path & "\problem")
        End If
        ' Steps to the parent of the current directory; the apply handler then restores its
        ' starting directory.
        System.IO.Directory.SetCurrentDirectory(System.IO.Directory.GetParent(System.IO.Directory.GetCurrentDirectory.ToString).ToString)
        Return True
    End Function

    ''' <summary>
    ''' Unpacks the array by fixed index, in the layout filled in temprun, and submits a job with
    ''' only the two journal entries in slots 6 to 9. It then deletes files relative to temp_path,
    ''' which temprun must already have set, and creates and disposes a MainWindow only to call
    ''' RestoreDefaultToAdvPostProPara.
    ''' </summary>
    Public Sub StartSimUsingBackWorker(ByVal Obj() As Object)
        Dim rsf As New FluentRsfInterface
        Dim SessionId As String
        Dim SimulationName As String
        Dim QueueName As String
        Dim Script As String
        Dim SolverProgram As String
        Dim DirectoryPath As String
        Dim InitialArgs As String
        Dim isNonInteractive As Integer
        Dim Dimension As String
        Dim projectId As Integer
        Dim Args As String
        Dim JournalFilesList As New SortedList
        Dim JournalFileName1 As String
        Dim JournalFilePath1 As String
        Dim JournalFileName2 As String
        Dim JournalFilePath2 As String

        SessionId = CType(Obj(0), String)
        SimulationName = CType(Obj(1), String)
        QueueName = CType(Obj(2), String)
        Script = CType(Obj(3), String)
        SolverProgram = CType(Obj(4), String)
        DirectoryPath = CType(Obj(5), String)
        JournalFileName1 = CType(Obj(6), String)
        JournalFilePath1 = CType(Obj(7), String)
        JournalFileName2 = CType(Obj(8), String)
        JournalFilePath2 = CType(Obj(9), String)
        ' SortedList.Add throws on a Nothing key or a duplicate key, so the two journal names in
        ' the array must differ.
        JournalFilesList.Add(JournalFileName1, JournalFilePath1)
        JournalFilesList.Add(JournalFileName2, JournalFilePath2)
        InitialArgs = CType(Obj(10), String)
        isNonInteractive = CType(Obj(11), Integer)
        Dimension = CType(Obj(12), String)
        Args = CType(Obj(13), String)
        projectId = rsf.StartSimulation(SessionId, SimulationName, QueueName, Script, SolverProgram, DirectoryPath, JournalFilesList, InitialArgs, isNonInteractive, Dimension, Args)
        'For BackGround Worker Remove the model and problem files
        If System.IO.File.Exists(temp_path & "\model") = True Then
            System.IO.File.Delete(temp_path & "\model")
        End If
        If System.IO.File.Exists(temp_path & "\problem") = True Then
            System.IO.File.Delete(temp_path & "\problem")
        End If
        Dim MyPostProForm As New MainWindow
        MyPostProForm.RestoreDefaultToAdvPostProPara()

        MyPostProForm.Dispose()

    End Sub
    ''' <summary>
    ''' Signature matches StartSimUsingBackWorker, taking the whole argument array as its single
    ''' parameter.
    ''' </summary>
    Public Delegate Sub delStartSim(ByVal Obj() As Object)

    ''' <summary>
    ''' Polls for error.log in path every 2 seconds while proc runs, with one nested call per poll,
    ''' so a process that runs 10 seconds without the file nests about five calls. After the process
    ''' exits it reports whether the file exists. The 1 and 0 return values are converted to True
    ''' and False.
    ''' </summary>
    Function waitForFile(ByVal proc As Process, ByVal path As String) As Boolean
        Dim fle As String = path & "\error.log"
        Dim ret As Boolean
        If proc.HasExited = False Then
            If Not (System.IO.File.Exists(fle)) Then
                System.Threading.Thread.Sleep(2000)

                ret = waitForFile(proc, path)
                Return ret
            End If
            Return 1
        Else
            If Not (System.IO.File.Exists(fle)) Then
                Return 0
            End If
            Return 1
        End If

    End Function


    ''' <summary>
    ''' Recursively copies the files and subfolders of Src into Dest, overwriting files of the same
    ''' name. A missing Src throws DirectoryNotFoundException. If Dest exists and bQuiet is False,
    ''' the user is asked to confirm, and Cancel leaves by Exit Function, returning the default
    ''' False. The recursive calls pass True, so only the top-level call can prompt. An empty Dest
    ''' makes the Substring call throw.
    ''' </summary>
    Function CopyDirectory(ByVal Src As String, ByVal Dest As String, Optional ByVal bQuiet As Boolean = False) As Boolean
        'copies a directory and its contents to a new location.
        ' Requires Imports System.IO

        ' Ensure a source exists
        If Not Directory.Exists(Src) Then
            Throw New DirectoryNotFoundException("The directory " & Src & _
                                                  " does not exists")
        End If

        If Directory.Exists(Dest) Then
            If Not bQuiet Then
                If MessageBox.Show("directory " & Dest & " already exists." & _
                                    ControlChars.NewLine & _
                                    "If you continue, any files with " & _
                                    "the same name will be overwritten", _
                                    "Continue?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, _
                                    MessageBoxDefaultButton.Button2) = DialogResult.Cancel Then
                    ' Exit without copying
                    Exit Function
                End If
            End If
        End If

        ' Add a backslash to the path if it hasn't been included
        If Dest.Substring(Dest.Length - 1, 1) <> Path.DirectorySeparatorChar Then
            ' Adding the separator lets each child's name be appended directly: Dest "out" and
            ' file "a.txt" give "out\a.txt".
            Dest = Dest & Path.DirectorySeparatorChar
        End If

        ' Create the destination directory if it doesn't exist
        If Not Directory.Exists(Dest) Then
            Directory.CreateDirectory(Dest)
        End If

        ' This will hold each file/folder in the the source directory
        Dim fso() As String = Directory.GetFileSystemEntries(Src)

        ' Cycle through all objects in the array
        Dim tfso As String
        For Each tfso In fso
            If IO.Directory.Exists(tfso) Then
                ' If dir recursively call Me 
                Call CopyDirectory(tfso, Dest & _
                        Path.GetFileName(tfso), True)
            Else
                ' File.Copy (normalize your pathes!)
                File.Copy(tfso, Dest & _
                          Path.GetFileName(tfso), True)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' All four fields are copied into SimUserModule before SimulationStatusForm opens, the simulation name
    ''' without passing through checkSimname.
    ''' </summary>
    Sub viewStatBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewStatBttn.Click

        SimUserModule.userName = userName.Text
        SimUserModule.userPasswd = userPasswd.Text
        SimUserModule.SimName = SimName.Text
        SimUserModule.SimLoc = SimLoc.Text
        Me.Cursor = Cursors.WaitCursor

        ' The button stays disabled while the status dialog is open; ShowDialog blocks until that
        ' dialog closes, so it is enabled again only afterwards.
        viewStatBttn.Enabled = False
        Dim simstat As SimulationStatusForm
        simstat = New SimulationStatusForm
        simstat.ShowDialog()
        simstat.Refresh()
        viewStatBttn.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rescales the form by vert_ratio while keeping its aspect ratio, and stores the matching
    ''' horizontal factor in horz_ratio for the controls and font. For example, 400x300 with
    ''' vert_ratio 1.5 gives inversevert 1.333, height 450, width 600 and horz_ratio 1.5. The size
    ''' is then locked by setting minimum and maximum to the same value.
    ''' </summary>
    Private Sub Form11_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim inversevert As Double
        inversevert = Me.Width / Me.Height
        Me.Height *= vert_ratio
        With Me
            Dim originalWidth = .Width
            .Width = .Height * inversevert
            horz_ratio = .Width / originalWidth
        End With

        Dim newMinMaxSize As System.Drawing.Size
        newMinMaxSize.Width = Me.Size.Width
        newMinMaxSize.Height = Me.Size.Height
        Me.MinimumSize = newMinMaxSize
        Me.MaximumSize = newMinMaxSize

        Dim ControlX As Windows.Forms.Control
        For Each ControlX In Me.Controls
            Dim fontX As Drawing.Font = ControlX.Font
            ' Each control's position and size is scaled by the same two factors, so the layout
            ' keeps its proportions inside the resized form.
            ControlX.Scale(horz_ratio, vert_ratio)
        Next

        Dim NewFontSize As Double
        NewFontSize = Me.Font.SizeInPoints
        NewFontSize *= horz_ratio
        ' The form font is scaled by the horizontal factor only; for example, 8.25 pt with
        ' horz_ratio 1.5 becomes 12.375 pt.
        Me.Font = New Drawing.Font(Me.Font.FontFamily, CSng(NewFontSize))

        userName.Text = SimUserModule.userName
        userPasswd.Text = SimUserModule.userPasswd
        ' SimLoc is read from the text box only here and in viewStatBttn_Click, so the apply
        ' handler uses the value captured at load.
        SimUserModule.SimLoc = SimLoc.Text
        SimName.Enabled = True
        SimName.ReadOnly = False

    End Sub
    ''' <summary>
    ''' Returns True if simname matches no entry's first comma field. On a match it prompts through
    ''' newSimName and returns True as soon as a later name passes. A cancelled prompt sets the
    ''' result to False, but the scan continues through the rest of the list.
    ''' </summary>
    Function lastCheck(ByVal simname As String, ByVal arrayProjectNames As ArrayList) As Boolean
        Dim simflag As Boolean
        simflag = True
        If Not arrayProjectNames Is Nothing Then
            Dim commaSplit As Regex = New Regex(",")
            Dim matches() As String
            Dim i As Integer
            Dim total_proj_number As Integer = arrayProjectNames.Count - 1
            For i = 0 To total_proj_number
                matches = commaSplit.Split(CStr(arrayProjectNames.Item(i)))
                If matches(0) = simname Then
                    MsgBox("Another Simulation with this name exists, please provide a different Simulation Name")
                    If newSimName(arrayProjectNames) Then
                        Return True
                    Else
                        simflag = False
                    End If
                End If
            Next
        End If
        Return simflag
    End Function
    ''' <summary>
    ''' Returns the working directory chosen by getUserWorkingDir; createDir builds CoolSim_Files
    ''' under it.
    ''' </summary>
    Public Function findDir() As String
        Dim workingDir As String
        workingDir = getUserWorkingDir()
        Return workingDir
    End Function
    ''' <summary>
    ''' Looks up the key SOFTWARE\&lt;company&gt;\&lt;product&gt;, taking both parts from the
    ''' executable's version info, first under CurrentUser and then under LocalMachine. It returns
    ''' the WorkingDir value if that directory exists. A missing key, a missing value or a path that
    ''' does not exist falls through to AppDir.
    ''' </summary>
    Public Function getUserWorkingDir() As String
        Dim regkey As RegistryKey
        regkey = Registry.CurrentUser.OpenSubKey( _
          "SOFTWARE\" & getCompany() & "\" & getAppName, False)
        If regkey Is Nothing Then
            regkey = Registry.LocalMachine.OpenSubKey( _
            "SOFTWARE\" & getCompany() & "\" & getAppName, False)
        End If
        Dim userDir As String = ""
        If Not (regkey Is Nothing) Then
            userDir = CStr(regkey.GetValue("WorkingDir"))
            regkey.Close()
        End If
        If (System.IO.Directory.Exists(userDir)) Then
            Return userDir
        End If
        'let's infer a good choice from the appdir
        ' first let's find where there is like "c:/program files
        Dim PF As String
        PF = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim drive As String
        Dim driveIndex As Integer
        Dim ds() As String
        ds = System.IO.Directory.GetLogicalDrives()

        For driveIndex = 0 To ds.Length - 1
            drive = ds(driveIndex) & PF
            If (System.IO.Directory.Exists(drive)) Then
                drive = drive & "\" & Environment.UserName
                Exit For
            End If
        Next

        Return AppDir
    End Function
    Public Function getVersionString() As String
        ' Version details are read from the file of the running assembly; the three functions
        ' differ only in the field they return.
        Dim myFvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Return myFvi.ProductVersion
    End Function
    Public Function getAppName() As String
        Dim myFvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Return myFvi.ProductName
    End Function
    Public Function getCompany() As String
        Dim myFvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Return myFvi.CompanyName
    End Function
    ''' <summary>
    ''' Seeds CoolSim_Files under temp by copying CoolSim_Def and CoolSim_Set from AppDir. If
    ''' CoolSim_Files already exists it returns True without checking the subfolders. The
    ''' destinations are new, so CopyDirectory does not prompt, but a missing source folder under
    ''' AppDir makes it throw.
    ''' </summary>
    Function createDir(ByVal temp As String) As Boolean
        Dim newsdir As String
        If System.IO.Directory.Exists(temp & "\CoolSim_Files") Then
            Return True
        Else
            System.IO.Directory.CreateDirectory(temp & "\CoolSim_Files")

            newsdir = AppDir
            Dim tempdir As String
            tempdir = newsdir
            newsdir = newsdir & "\CoolSim_Def"
            CopyDirectory(newsdir, temp & "\CoolSim_Files\CoolSim_Def", False)
            tempdir = tempdir + "\CoolSim_Set"
            CopyDirectory(tempdir, temp & "\CoolSim_Files\CoolSim_Set", False)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Runs on the worker thread and queues StartSimUsingBackWorker onto the UI thread, then waits
    ''' for the queued call to finish. The array is wrapped in a one-element Object array so
    ''' BeginInvoke passes it as the single Obj argument rather than spreading its elements over the
    ''' parameter list.
    ''' </summary>
    Private Sub SimBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles SimBackgroundWorker.DoWork
        Dim Obj(14) As Object
        Obj = CType(e.Argument, Object())
        Try
            Dim DoneFlag As System.IAsyncResult
            DoneFlag = Me.BeginInvoke(objdelStartSim, New Object() {Obj})
            ' WaitOne(-1) blocks with no timeout until the queued call completes, so the loop
            ' normally ends after a single pass.
            While DoneFlag.IsCompleted = False
                System.Windows.Forms.Application.DoEvents()
                DoneFlag.AsyncWaitHandle.WaitOne(-1, False)
            End While
        Catch ex As Exception
            Me.BeginInvoke(objdelStartSim, CType(Nothing, Object()), CType(ex.Message, String))

        End Try


    End Sub

End Class
