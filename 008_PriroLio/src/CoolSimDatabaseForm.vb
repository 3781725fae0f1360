' Shows a modal dialog for picking a cooling-unit library entry, first by manufacturer and then by
' file. On load it resizes itself and its controls from the shared vert_ratio, stores the derived
' horz_ratio, and fills the manufacturer list according to Flowtype. Selecting a manufacturer
' lists the file names from a folder under the user's working directory, which comes from the
' registry or AppDir. OK copies both selections into CracLib and CracLibType; Cancel sets them to
' Nothing. The caller must set frm and Flowtype before the form loads.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms.Button
Imports System.IO
Imports Microsoft.Win32

Public Class CoolSimDatabaseForm
    Public Sub New()
        MyBase.New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

    End Sub
    Dim main As MainWindow

    Private m_frm As Windows.Forms.Form
    Private m_Flowtype As Integer

    ''' <summary>
    ''' Form handed in by the caller; Form19_Load reads it into main, so it has to be set before the
    ''' dialog is shown.
    ''' </summary>
    Public Property frm() As Windows.Forms.Form
        Get
            Return m_frm
        End Get
        Set(ByVal Value As Windows.Forms.Form)
            m_frm = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the manufacturer set and library folders: 0 gives DataAire, Liebert and User
    ''' Defined; 1 gives APC and User Defined; 2 gives Liebert from a separate top-flow folder and
    ''' User Defined. Any other value leaves the manufacturer list empty.
    ''' </summary>
    Public Property Flowtype() As Integer
        Get
            Return m_Flowtype
        End Get
        Set(ByVal Value As Integer)
            m_Flowtype = Value
        End Set
    End Property
    ''' <summary>
    ''' Copies the current file and manufacturer choices into the shared values before closing. If
    ''' nothing is selected, SelectedItem gives Nothing. Setting DialogResult closes a modally shown
    ''' form and returns OK to the caller.
    ''' </summary>
    Private Sub appBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles appBttn.Click
        CracLib = copyCRACFrom.SelectedItem
        CracLibType = cracmanf.SelectedItem
        Me.DialogResult = DialogResult.OK
    End Sub
    ''' <summary>
    ''' Clears both shared values so a cancelled dialog leaves no earlier choice behind.
    ''' </summary>
    Private Sub canBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles canBttn.Click
        CracLib = Nothing
        CracLibType = Nothing
        Me.DialogResult = DialogResult.Cancel
    End Sub


    ''' <summary>
    ''' Resizes the form by the shared vertical ratio while keeping its aspect ratio. For example, a
    ''' 600x400 form with vert_ratio 1.5 becomes 600 high and CInt(600*1.5)=900 wide, so horz_ratio
    ''' = 900/600 = 1.5. Integer rounding of the width can make horz_ratio differ slightly from
    ''' vert_ratio.
    ''' </summary>
    Private Sub Form19_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        main = New MainWindow
        main = frm

        ' Taken before the height changes; reading it afterwards would give the wrong width.
        Dim form_ratio As Double = Me.Width / Me.Height

        Me.Height *= vert_ratio

        Dim temp As Object = Me.Width
        Me.Width = CInt(Me.Height * form_ratio)
        ' Stored in the shared horz_ratio, which the control and font scaling below both use.
        horz_ratio = Me.Width / temp
        Dim New_Size As New System.Drawing.Size
        With New_Size
            .Width = Me.Size.Width
            .Height = Me.Size.Height
        End With

        ' Equal minimum and maximum sizes fix the window at the scaled size so the user cannot
        ' resize it.
        Me.MinimumSize = New_Size
        Me.MaximumSize = New_Size

        ' Each top-level control's location and size are scaled by the two ratios; child controls
        ' inside containers are scaled through their parents.
        For Each Cntrl As Control In Me.Controls
            Dim New_Font = Cntrl.Font
            Cntrl.Scale(horz_ratio, vert_ratio)
        Next

        'Get font size of the form
        Dim font_size As Double = Me.Font.SizeInPoints

        'Scale the font size based on the resultion ratio of user's and developer's screen
        font_size *= horz_ratio

        'Generate the scaled font
        Me.Font = New Drawing.Font(Me.Font.FontFamily, font_size)

        ' Setting SelectedItem to the first entry changes the selected index, which raises
        ' cracmanf_SelectedIndexChanged. That handler fills the file list, so the dialog opens
        ' with a list already loaded.
        cracmanf.Items.Clear()
        If Flowtype = 0 Then
            cracmanf.Items.Add("DataAire")
            cracmanf.Items.Add("Liebert")
            cracmanf.Items.Add("User Defined")
            cracmanf.SelectedItem = ("DataAire")
        ElseIf Flowtype = 1 Then
            cracmanf.Items.Add("APC")
            cracmanf.Items.Add("User Defined")
            cracmanf.SelectedItem = ("APC")
        ElseIf Flowtype = 2 Then
            cracmanf.Items.Add("Liebert")
            cracmanf.Items.Add("User Defined")
            cracmanf.SelectedItem = ("Liebert")
        End If

    End Sub
    ''' <summary>
    ''' Thin wrapper; every folder lookup in the selection handler goes through here.
    ''' </summary>
    Public Function findDir() As String

        Return getUserWorkingDir()

    End Function
    ''' <summary>
    ''' Looks for the app's key under the current user first and falls back to the local machine.
    ''' The key path is built from the company and product names in the executable's version
    ''' resource. Only an existing folder read from WorkingDir is returned; otherwise the result is
    ''' AppDir.
    ''' </summary>
    Public Function getUserWorkingDir() As String
        ' Opens the WorkingDir registry key under this user account and determines if there currently exists a valid folder.
        '
        ' Opens the registry key under this user or the local machine
        Dim workKey As RegistryKey = _
        Registry.CurrentUser.OpenSubKey("SOFTWARE\" & getCompany() & "\" & getAppName, False)
        If workKey Is Nothing Then
            workKey = _
            Registry.LocalMachine.OpenSubKey("SOFTWARE\" & getCompany() & "\" & getAppName, False)

        End If
        ' Initialize with empty string.
        Dim workingFolder As String = ""
        ' GetValue returns Nothing when WorkingDir is absent. Directory.Exists then gives False,
        ' so a missing value or key takes the same fallback as a bad path.
        If Not workKey Is Nothing Then
            ' If WorkingDir exists under the registry key, set workingFolder = to the key value.
            workingFolder = workKey.GetValue("WorkingDir")
            workKey.Close()
        End If
        If System.IO.Directory.Exists(workingFolder) Then
            ' workingFolder is a valid folder, then
            ' return workingFolder.
            Return workingFolder
        Else
            Dim path As String
            Dim i As Integer
            ' Get the MyDocuments Folder.
            path = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Dim drives() As String = Directory.GetLogicalDrives()
            Dim MyDocuments As String
            For i = 0 To drives.Length - 1
                ' Look for the MyDocuments folder under the current drive. If not found then increment
                ' i to look under the next drive drive.
                MyDocuments = drives(i) & path
                If Directory.Exists(MyDocuments) Then
                    ' Path was found.  Add username and break out of loop.
                    MyDocuments = MyDocuments + "\" + Environment.UserName()
                    Exit For
                End If
            Next

            ' Reached whenever the registry gave no existing folder.
            Return AppDir

        End If
    End Function

    ''' <summary>
    ''' Each of these three helpers re-reads the file version info of the running assembly on every
    ''' call; nothing is cached.
    ''' </summary>
    Function getVersionString() As String
        'The lines below give the Application Version.
        Dim Version As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Return Version.ProductVersion
    End Function
    Function getAppName() As String
        'The lines below give the Application Name.
        Dim Version As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Return Version.ProductName
    End Function
    Function getCompany() As String
        'The lines below give the Company Name.
        Dim Version As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Return Version.CompanyName
    End Function


    ''' <summary>
    ''' Rebuilds the file list whenever the manufacturer changes, branching first on Flowtype and
    ''' then on the manufacturer name. Each branch lists the files of one folder under the working
    ''' directory, sorted, with folder and extension stripped. If SelectedItem is Nothing, no case
    ''' matches and the list is left unchanged.
    ''' </summary>
    Private Sub cracmanf_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cracmanf.SelectedIndexChanged
        Dim make As String
        make = cracmanf.SelectedItem
        If Flowtype = 0 Then

            Select Case make
                Case "Liebert"


                    Dim CracManufer As String
                    Dim namesManuf() As String
                    Dim CracDir As String
                    Dim i As Integer = 0


                    CracDir = findDir()

                    ' The trailing backslash is harmless for Directory.Exists and GetFiles.
                    CracManufer = CracDir & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\LIEBERT\"

                    If System.IO.Directory.Exists(CracManufer) Then
                        namesManuf = System.IO.Directory.GetFiles(CracManufer)
                        ' All paths share the same folder prefix, so sorting full paths orders the
                        ' entries by file name.
                        Array.Sort(namesManuf)
                        copyCRACFrom.Items.Clear()

                        For i = 0 To namesManuf.Length - 1
                            ' Keeps only the text after the last backslash, e.g.
                            ' "C:\W\CoolSim_Files\...\LIEBERT\Unit-A.abc" becomes "Unit-A.abc".
                            namesManuf(i) = namesManuf(i).Remove(0, namesManuf(i).LastIndexOf("\") + 1)
                            ' Drops the extension after the last dot, e.g. "Unit-A.abc" becomes
                            ' "Unit-A". A file name with no dot is kept as it is.
                            namesManuf(i) = Path.GetFileNameWithoutExtension(namesManuf(i))
                            copyCRACFrom.Items.Add(namesManuf(i))

                        Next
                    Else
                        copyCRACFrom.Items.Clear()
                    End If
                    ' If the folder is missing, the list is cleared. Index 0 is set only when
                    ' the list holds entries.
                    If copyCRACFrom.Items.Count > 0 Then copyCRACFrom.SelectedIndex = 0



                ' Same steps as the Liebert case, over the DataAire folder.
                Case "DataAire"

                    Dim CracManufer As String
                    Dim namesManuf() As String
                    Dim CracDir As String
                    Dim i As Integer = 0


                    CracDir = findDir()

                    CracManufer = CracDir & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\DataAire\"

                    If System.IO.Directory.Exists(CracManufer) Then
                        namesManuf = System.IO.Directory.GetFiles(CracManufer)
                        Array.Sort(namesManuf)
                        copyCRACFrom.Items.Clear()

                        For i = 0 To namesManuf.Length - 1
                            namesManuf(i) = namesManuf(i).Remove(0, namesManuf(i).LastIndexOf("\") + 1)
                            namesManuf(i) = Path.GetFileNameWithoutExtension(namesManuf(i))
                            copyCRACFrom.Items.Add(namesManuf(i))

                        Next
                    Else
                        copyCRACFrom.Items.Clear()
                    End If
                    If copyCRACFrom.Items.Count > 0 Then copyCRACFrom.SelectedIndex = 0

                ' The user library folder is shared by all three flow types. Unlike the built-in
                ' makes, an empty or missing folder shows a message and switches back to the first
                ' manufacturer.
                Case "User Defined"
                    Dim CracManufer As String
                    Dim namesManuf() As String
                    Dim CracDir As String
                    Dim i As Integer = 0

                    CracDir = findDir()

                    CracManufer = CracDir & "\CoolSim_Files\User_Lib\CRAC_Lib\"

                    If System.IO.Directory.Exists(CracManufer) Then
                        namesManuf = System.IO.Directory.GetFiles(CracManufer)
                        Array.Sort(namesManuf)
                        copyCRACFrom.Items.Clear()

                        For i = 0 To namesManuf.Length - 1
                            namesManuf(i) = namesManuf(i).Remove(0, namesManuf(i).LastIndexOf("\") + 1)
                            namesManuf(i) = Path.GetFileNameWithoutExtension(namesManuf(i))
                            ' Exact name match; a file whose name without extension is New-Lib is
                            ' never offered.
                            If namesManuf(i) <> "New-Lib" Then
                                copyCRACFrom.Items.Add(namesManuf(i))
                            End If

                        Next

                        If copyCRACFrom.Items.Count > 0 Then
                            copyCRACFrom.SelectedIndex = 0
                        Else
                            MsgBox("There are no User Components available in the Database.", MsgBoxStyle.Information, "CoolSim - Database")
                            ' Moving the selection back to index 0 raises this handler again,
                            ' which loads the first manufacturer's files, so the list is not left
                            ' empty.
                            cracmanf.SelectedIndex = 0

                        End If
                    Else
                        MsgBox("There are no User Components available in the Database.", MsgBoxStyle.Information, "CoolSim - Database")
                        cracmanf.SelectedIndex = 0
                    End If

            End Select
        End If

        ' The flow-type checks are separate Ifs, but only one can match because Flowtype holds a
        ' single value.
        If Flowtype = 1 Then

            Select Case make
                Case "APC"

                    Dim CracManufer As String
                    Dim namesManuf() As String
                    Dim CracDir As String
                    Dim i As Integer = 0


                    CracDir = findDir()

                    ' For Flowtype 1 the APC folder is the only built-in library.
                    CracManufer = CracDir & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\APC\"

                    If System.IO.Directory.Exists(CracManufer) Then
                        namesManuf = System.IO.Directory.GetFiles(CracManufer)
                        Array.Sort(namesManuf)
                        copyCRACFrom.Items.Clear()

                        For i = 0 To namesManuf.Length - 1
                            namesManuf(i) = namesManuf(i).Remove(0, namesManuf(i).LastIndexOf("\") + 1)
                            namesManuf(i) = Path.GetFileNameWithoutExtension(namesManuf(i))
                            copyCRACFrom.Items.Add(namesManuf(i))

                        Next
                    Else
                        copyCRACFrom.Items.Clear()
                    End If
                    If copyCRACFrom.Items.Count > 0 Then copyCRACFrom.SelectedIndex = 0


                ' Same as the Flowtype 0 User Defined case: New-Lib is excluded and an empty
                ' result falls back to index 0.
                Case "User Defined"

                    Dim CracManufer As String
                    Dim namesManuf() As String
                    Dim CracDir As String
                    Dim i As Integer = 0


                    CracDir = findDir()

                    CracManufer = CracDir & "\CoolSim_Files\User_Lib\CRAC_Lib\"

                    If System.IO.Directory.Exists(CracManufer) Then
                        namesManuf = System.IO.Directory.GetFiles(CracManufer)
                        Array.Sort(namesManuf)
                        copyCRACFrom.Items.Clear()

                        For i = 0 To namesManuf.Length - 1
                            namesManuf(i) = namesManuf(i).Remove(0, namesManuf(i).LastIndexOf("\") + 1)
                            namesManuf(i) = Path.GetFileNameWithoutExtension(namesManuf(i))
                            If namesManuf(i) <> "New-Lib" Then
                                copyCRACFrom.Items.Add(namesManuf(i))
                            End If
                        Next

                        If copyCRACFrom.Items.Count > 0 Then
                            copyCRACFrom.SelectedIndex = 0
                        Else
                            MsgBox("There are no User Components available in the Database.", MsgBoxStyle.Information, "CoolSim - Database")
                            cracmanf.SelectedIndex = 0

                        End If
                    Else
                        MsgBox("There are no User Components available in the Database.", MsgBoxStyle.Information, "CoolSim - Database")
                        cracmanf.SelectedIndex = 0
                    End If

            End Select
        End If


        ' For Flowtype 2 the Liebert entry reads TopFlow_Liebert, not the LIEBERT folder used for
        ' Flowtype 0, so the same make shows a different file set.
        If Flowtype = 2 Then
            Select Case make
                Case "Liebert"
                    Dim CracManufer As String
                    Dim namesManuf() As String
                    Dim CracDir As String
                    Dim i As Integer = 0


                    CracDir = findDir()

                    CracManufer = CracDir & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\TopFlow_Liebert\"

                    If System.IO.Directory.Exists(CracManufer) Then
                        namesManuf = System.IO.Directory.GetFiles(CracManufer)
                        Array.Sort(namesManuf)
                        copyCRACFrom.Items.Clear()
                        For i = 0 To namesManuf.Length - 1
                            namesManuf(i) = namesManuf(i).Remove(0, namesManuf(i).LastIndexOf("\") + 1)
                            namesManuf(i) = Path.GetFileNameWithoutExtension(namesManuf(i))
                            copyCRACFrom.Items.Add(namesManuf(i))


                        Next
                    Else
                        copyCRACFrom.Items.Clear()
                    End If
                    If copyCRACFrom.Items.Count > 0 Then copyCRACFrom.SelectedIndex = 0

                ' Same user-library handling as the other flow types, including the message and
                ' the return to index 0 when nothing remains.
                Case "User Defined"
                    Dim CracManufer As String
                    Dim namesManuf() As String
                    Dim CracDir As String
                    Dim i As Integer = 0


                    CracDir = findDir()

                    CracManufer = CracDir & "\CoolSim_Files\User_Lib\CRAC_Lib\"

                    If System.IO.Directory.Exists(CracManufer) Then
                        namesManuf = System.IO.Directory.GetFiles(CracManufer)
                        Array.Sort(namesManuf)
                        copyCRACFrom.Items.Clear()

                        For i = 0 To namesManuf.Length - 1
                            namesManuf(i) = namesManuf(i).Remove(0, namesManuf(i).LastIndexOf("\") + 1)
                            namesManuf(i) = Path.GetFileNameWithoutExtension(namesManuf(i))
                            If namesManuf(i) <> "New-Lib" Then
                                copyCRACFrom.Items.Add(namesManuf(i))
                            End If

                        Next

                        If copyCRACFrom.Items.Count > 0 Then
                            copyCRACFrom.SelectedIndex = 0
                        Else
                            MsgBox("There are no User Components available in the Database.", MsgBoxStyle.Information, "CoolSim - Database")
                            cracmanf.SelectedIndex = 0

                        End If
                    Else
                        MsgBox("There are no User Components available in the Database.", MsgBoxStyle.Information, "CoolSim - Database")
                        cracmanf.SelectedIndex = 0
                    End If
            End Select
        End If
    End Sub
End Class
