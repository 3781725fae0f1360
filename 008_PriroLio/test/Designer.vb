''' <summary>
''' Opens MainWindow the way the login form's offline choice does, behind the login check, with
''' the program's data files (CoolSim_Files beside this assembly) as the working folder. A
''' background thread answers the message boxes the jobs show, so a test never waits on one.
''' </summary>
Module Designer
    Public Messages As New List(Of String)
    ''' <summary>The file the next file dialog takes; String.Empty cancels it.</summary>
    Public NextFile As String
    ''' <summary>When set, the next form of the program that shows is handed to it instead of closed.</summary>
    Public OnForm As Action(Of Form)
    Private closer As Threading.Thread

    ''' <summary>
    ''' Does nothing: run once in the test domain, this assembly is the domain's entry assembly, which the
    ''' CoolSim application File > Import starts reads, as it reads PriroLio.exe (the test host's domain
    ''' has none under Mono).
    ''' </summary>
    Public Sub Main()
    End Sub

    Public Function OpenMainWindow() As MainWindow
        Environment.SetEnvironmentVariable("COOLSIM_LEGECY_WORKING_DIR", Path.GetDirectoryName(GetType(Designer).Assembly.Location))
        If closer Is Nothing Then
            If Assembly.GetEntryAssembly() Is Nothing Then AppDomain.CurrentDomain.ExecuteAssembly(GetType(Designer).Assembly.Location)
            Dim pump As New Control
            pump.CreateControl()
            closer = New Threading.Thread(AddressOf AnswerDialogs)
            closer.IsBackground = True
            closer.Start(pump)
        End If
        Dim m As New MainWindow
        m.Show()
        Application.DoEvents()
        Return m
    End Function

    ''' <summary>Lets the forms a job shows open and be answered.</summary>
    Public Sub Settle()
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        Next
    End Sub

    ''' <summary>Runs a private handler or method of the window, as its menu or button would.</summary>
    Public Function Run(ByVal m As Form, ByVal name As String, ParamArray args() As Object) As Object
        Dim mi As MethodInfo = m.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        Try
            Return mi.Invoke(m, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Function Field(ByVal m As Object, ByVal name As String) As Object
        Return m.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(m)
    End Function

    ''' <summary>Drops a palette item on the design surface at a point of the surface.</summary>
    Public Sub Drop(ByVal m As MainWindow, ByVal item As Object, ByVal x As Integer, ByVal y As Integer)
        Dim p As Point = m.DesignSurface1.PointToScreen(New Point(x, y))
        Run(m, "designsurface1_DragDrop", m.DesignSurface1, New DragEventArgs(New DataObject(item), 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    ''' <summary>Adds a baffle to the design and drops it on the surface, as a press on the baffle button does.</summary>
    Public Sub DropBaffle(ByVal m As MainWindow, ByVal x As Integer, ByVal y As Integer)
        Dim baffle As New BaffleVO
        CType(Field(m, "arlBaffleObject"), ArrayList).Add(baffle)
        Drop(m, baffle, x, y)
    End Sub

    ''' <summary>
    ''' Does a job with the program's folder beside this assembly (where the guides ship, as beside
    ''' PriroLio.exe) and a stand-in for the desktop's opener, xdg-open, first on the PATH; returns
    ''' the paths it was given once it has been given count.
    ''' </summary>
    Public Function Opened(ByVal count As Integer, ByVal job As Action) As String()
        Dim bin As String = Path.Combine(Path.GetTempPath(), "PriroLioOpener")
        Dim list As String = Path.Combine(bin, "opened")
        Directory.CreateDirectory(bin)
        File.Delete(list)
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> " & list & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim pathVar As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & pathVar)
        AppDirModule.AppDir = Path.GetDirectoryName(GetType(Designer).Assembly.Location)
        Try
            job()
        Finally
            Environment.SetEnvironmentVariable("PATH", pathVar)
        End Try
        For i As Integer = 1 To 50
            If File.Exists(list) AndAlso File.ReadAllLines(list).Length >= count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return If(File.Exists(list), File.ReadAllLines(list), New String() {})
    End Function

    Public Function Slot(ByVal m As MainWindow, ByVal arrayName As String, ByVal countName As String) As Object
        Return CType(Field(m, arrayName), Array).GetValue(CInt(Field(m, countName)))
    End Function

    Private Sub AnswerDialogs(ByVal owner As Object)
        Dim m As Control = owner
        Do
            Threading.Thread.Sleep(300)
            Try
                m.BeginInvoke(New MethodInvoker(AddressOf AnswerOpenDialogs))
            Catch
            End Try
        Loop
    End Sub

    Private Sub AnswerOpenDialogs()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse TypeOf f Is MainWindow Then Continue For
            Dim fields = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If fields IsNot Nothing Then
                Messages.Add(CStr(fields.GetValue(f)))
                Press(f, "OK", "Yes")
            ElseIf OnForm IsNot Nothing AndAlso f.GetType().Assembly Is GetType(MainWindow).Assembly Then
                Dim work As Action(Of Form) = OnForm
                OnForm = Nothing
                work(f)
            ElseIf f.GetType().Assembly Is GetType(MainWindow).Assembly Then
                ' A form of the program: its title and list rows are kept, then it is closed.
                Messages.Add(f.Text)
                For Each c As Control In AllControls(f)
                    If TypeOf c Is ListView Then
                        For Each it As ListViewItem In CType(c, ListView).Items
                            Messages.Add(String.Join(";", it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(x) x.Text)))
                        Next
                    End If
                Next
                f.Close()
            ElseIf f.GetType().Name = "DialogForm" AndAlso NextFile IsNot Nothing Then
                For Each c As Control In AllControls(f)
                    If c.GetType() Is GetType(ComboBox) AndAlso Not c.Text.Contains("(*.") Then c.Text = NextFile
                Next
                Press(f, If(NextFile = "", "Cancel", "Open"), "Save")
                NextFile = Nothing
            End If
        Next
    End Sub

    Private Sub Press(ByVal f As Form, ByVal ParamArray texts() As String)
        For Each c As Control In AllControls(f)
            If TypeOf c Is Button AndAlso texts.Contains(c.Text.Replace("&", "")) Then
                CType(c, Button).PerformClick()
                Exit Sub
            End If
        Next
        f.Close()
    End Sub

    Private Function AllControls(ByVal p As Control) As List(Of Control)
        Dim l As New List(Of Control)
        For Each c As Control In p.Controls
            l.Add(c)
            l.AddRange(AllControls(c))
        Next
        Return l
    End Function
End Module

''' <summary>
''' The design window a test class's jobs are done in, opened before each test and closed after
''' it, and a folder of the class's own for the designs they write.
''' </summary>
Public MustInherit Class DesignWindowTest

    Protected m As MainWindow
    Protected ReadOnly designs As String = Path.Combine(Path.GetTempPath(), "PriroLio" & Me.GetType().Name)

    <TestInitialize>
    Public Sub Open()
        Messages.Clear()
        m = OpenMainWindow()
        Directory.CreateDirectory(designs)
    End Sub

    <TestCleanup>
    Public Sub Close()
        OnForm = Nothing
        m.Dispose()
    End Sub

    ''' <summary>A design Run accepts: a CRAC, a rack, a tile and, for the ceiling return, a grill.</summary>
    Protected Sub DropARunnableDesign()
        m.celReturn.Checked = True
        Drop(m, Slot(m, "crackObject", "crack_count"), 120, 260)
        Drop(m, Slot(m, "rackObject", "rack_count"), 300, 300)
        Drop(m, Slot(m, "tileobject", "tile_count"), 300, 420)
        Drop(m, Slot(m, "grilobject", "gril_count"), 800, 500)
    End Sub
End Class
