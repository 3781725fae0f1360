Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Diagnostics.Process
Imports System.Drawing.Printing
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports Microsoft.Win32
''' <summary>
''' Login window that lets the user either sign in online against an RSF service or continue
''' offline, then hands control to a MainWindow created when the form loads. On load it pre-fills
''' saved credentials from a RememberMe.def file, and after a successful online login it can rewrite
''' that file, restricted to the current Windows user. Both file paths come from a working directory
''' resolved through the registry, keyed by the company and product names in the executable's
''' version resource. SimUserModule.LoginFlag records the chosen mode before the main window is
''' shown.
''' </summary>
Public Class CoolSimLoginForm
    Private M As MainWindow
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        Dim sRsfUrl, sResultUser, sEnv As String
        Dim M_rsf As Welvoro.RSFLib.FluentRsfInterface

        ' Online mode takes the service URL from the RSFLib_URL environment variable when it is
        ' set and non-empty, otherwise from the built-in address.
        If rbtnOnline.Checked = True Then

            sEnv = Environ("RSFLib_URL")
            If String.IsNullOrEmpty(sEnv) Then
                sRsfUrl = "https://rsolve.fluent.com/fluent/services/MsgApi"
            Else
                sRsfUrl = sEnv
            End If
            M_rsf = New Welvoro.RSFLib.FluentRsfInterface


            ' The flag is reset to online mode before validation, so an early return still leaves
            ' 0 rather than an earlier offline value.
            SimUserModule.LoginFlag = 0
            If txtUserName.Text = "" Or txtPassword.Text = "" Then
                MsgBox("Please Enter Proper UserName and Password", , "CoolSim")
                txtPassword.Text = ""
                Return
            End If




            ' Login returns the sentinel strings "connectionerror" or "loginerror", or Nothing, on
            ' failure. Any other value counts as success. A Nothing result fails both string
            ' comparisons, because VB compares Nothing as an empty string, so it reaches the third
            ' check.
            sResultUser = M_rsf.Login(txtUserName.Text, txtPassword.Text, sRsfUrl)
            If sResultUser = "connectionerror" Then
                MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
                txtPassword.Text = ""
                txtUserName.Text = ""

            Else
                If sResultUser = "loginerror" Then
                    MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
                    txtPassword.Text = ""
                    txtUserName.Text = ""

                Else
                    If sResultUser Is Nothing Then
                        MsgBox("Error while connecting to RSF.", MsgBoxStyle.Information, "CoolSim Error")
                        txtPassword.Text = ""
                        txtUserName.Text = ""

                    Else

                        ' On success the entered credentials are copied into userName and
                        ' userPasswd, and RememberMe runs while the text boxes still hold them.
                        userName = txtUserName.Text
                        userPasswd = txtPassword.Text
                        SimUserModule.LoginFlag = 0
                        RememberMe()
                        Me.Hide()
                        M.Show()
                        Me.Hide()

                    End If

                End If

            End If
        Else
            ' Offline mode skips every credential check and only records flag 1.
            SimUserModule.LoginFlag = 1
            Me.Hide()
            M.Show()
            Me.Hide()
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' LoadUID runs first, so saved credentials are filled in and the online option is selected. M
    ''' is then created once and reused by every later login click.
    ''' </summary>
    Private Sub CoolSimLoginForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadUID()
        M = New MainWindow
        Me.Icon = M.Icon
    End Sub

    ''' <summary>
    ''' Switching to offline clears and locks both fields. Switching back unlocks them but does not
    ''' restore the cleared text.
    ''' </summary>
    Private Sub rbtnOffline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnOffline.CheckedChanged
        If rbtnOffline.Checked = True Then
            txtPassword.Text = ""
            txtUserName.Text = ""
            txtPassword.ReadOnly = True
            txtUserName.ReadOnly = True
        End If
    End Sub

    Private Sub rbtnOnline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtnOnline.CheckedChanged
        If rbtnOnline.Checked = True Then
            txtPassword.ReadOnly = False
            txtUserName.ReadOnly = False
        End If
    End Sub

    Private Sub txtUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserName.TextChanged

    End Sub

    Private Sub chkRemaimberMe_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemaimberMe.CheckedChanged

    End Sub
    ''' <summary>
    ''' Saves the credentials only when the checkbox is ticked. If it is not ticked, any existing
    ''' file is left as is, so LoadUID still reads it next time. Any failure, such as a missing
    ''' target directory, is silently ignored.
    ''' </summary>
    Sub RememberMe()
        Try
            Dim defFile, dirTemp As String
            Dim fs As FileStream
            dirTemp = findDir() + "\CoolSim_Files\CoolSim_Def"
            If Me.chkRemaimberMe.Checked = True Then
                defFile = dirTemp + "\RememberMe.def"

                ' The file is created empty first so that the access rules can be applied before
                ' any credentials are written. FileMode.Create then truncates it, leaving the
                ' username on the first line and the password on the second.
                If Not File.Exists(defFile) Then File.Create(defFile).Close()
                If File.Exists(defFile) Then
                    File.SetAccessControl(defFile, CurrentUserOnlySecurity())
                    fs = New FileStream(defFile, FileMode.Create)
                    Dim sb As New StreamWriter(fs)
                    sb.WriteLine(txtUserName.Text)
                    sb.WriteLine(txtPassword.Text)
                    sb.Close()
                    fs.Close()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Function CurrentUserOnlySecurity() As FileSecurity
        Dim security As New FileSecurity()
        ' Blocks inherited permissions and discards them, so the only rule left is the
        ' full-control allow rule for the current user's SID added next.
        security.SetAccessRuleProtection(True, False)
        security.AddAccessRule(New FileSystemAccessRule(WindowsIdentity.GetCurrent().User, FileSystemRights.FullControl, AccessControlType.Allow))
        Return security
    End Function
    Public Sub LoadUID()


        Try
            Dim dirTemp, RememberFile As String

            dirTemp = findDir() + "\CoolSim_Files\CoolSim_Def"

            RememberFile = dirTemp + "\RememberMe.def"

            If File.Exists(RememberFile) Then
                Dim sr As New StreamReader(RememberFile)
                Dim userName, userPassowrd As String
                userName = sr.ReadLine()
                userPassowrd = sr.ReadLine()
                ' ReadLine returns Nothing past the end of the file, and VB treats Nothing <> ""
                ' as False, so a file with fewer than two non-empty lines fills in nothing.
                If userName <> "" And userPassowrd <> "" Then

                    Me.txtUserName.Text = userName
                    Me.txtPassword.Text = userPassowrd
                    Me.rbtnOnline.Checked = True
                End If

                sr.Close()

            End If
        Catch ex As Exception
        End Try

    End Sub
    Public Function findDir() As String
        Return getUserWorkingDir()
    End Function
    ''' <summary>
    ''' Looks up the WorkingDir value under SOFTWARE\company\product, first in HKEY_CURRENT_USER and
    ''' then in HKEY_LOCAL_MACHINE. It returns that value only if the directory exists, and
    ''' otherwise returns AppDirModule.AppDir.
    ''' </summary>
    Public Function getUserWorkingDir() As String
        ' Helper function to get the Working Dir
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\" & getCompany() & "\" & getAppName(), False)
        Dim sRegWorkDir As String
        Dim asLogicalDrives() As String
        Dim s As String
        Dim sPersonalDir As String

        If key Is Nothing Then
            key = Registry.LocalMachine.OpenSubKey("SOFTWARE\" & getCompany() & "\" & getAppName(), False)
        End If


        sRegWorkDir = ""
        If Not key Is Nothing Then
            ' GetValue returns Nothing when the value is absent. Directory.Exists is False for
            ' both Nothing and an empty string, so either case falls through to the fallback.
            sRegWorkDir = key.GetValue("WorkingDir")
            key.Close()
        End If

        'Step 2: check if sRegWorkDir is a valid directoy, if so return it

        If System.IO.Directory.Exists(sRegWorkDir) Then
            'Return the WorkingDir now that we know it exists.
            Return sRegWorkDir
        End If

        sPersonalDir = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        asLogicalDrives = System.IO.Directory.GetLogicalDrives()

        Return AppDirModule.AppDir

    End Function
    ''' <summary>
    ''' The version, product name and company are all read from the version resource of the running
    ''' assembly's file, so the registry path above changes whenever the product name or company
    ''' name changes.
    ''' </summary>
    Public Function getVersionString() As String
        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Return fvi.ProductVersion

    End Function
    Public Function getAppName() As String
        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Return fvi.ProductName


    End Function
    Public Function getCompany() As String
        Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Return fvi.CompanyName

    End Function
End Class
