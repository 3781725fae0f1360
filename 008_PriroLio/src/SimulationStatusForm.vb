Imports Welvoro.RSFLib

''' <summary>
''' Job status: signs in to the Remote Simulation Facility with the user of SimUserModule and
''' lists the simulations there.
''' </summary>
Public Class SimulationStatusForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents statusList As System.Windows.Forms.ListBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Simulation Status"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(400, 280)
        statusList = New System.Windows.Forms.ListBox
        statusList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(statusList)
    End Sub

    ''' <summary>
    ''' All the work runs in Load, before the window is first shown. When sign-in fails the message
    ''' box appears and the form still opens, with an empty list.
    ''' </summary>
    Private Sub Form4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim URL As String
        ' A non-empty RSFLib_URL environment variable replaces the default service address.
        URL = Environ("RSFLib_URL")
        If String.IsNullOrEmpty(URL) Then
            URL = "https://rsolve.fluent.com/fluent/services/MsgApi"
        End If
        Dim rsf As New FluentRsfInterface
        Dim response As String
        ' Login blocks the UI thread, so the wait cursor is shown only around that call.
        ' GetProjectList later runs with the default cursor.
        Me.Cursor = Cursors.WaitCursor
        response = rsf.Login(SimUserModule.userName, SimUserModule.userPasswd, URL)
        Me.Cursor = Cursors.Default
        ' Or does not short-circuit, so both tests run. In Visual Basic, = compares Nothing as an
        ' empty string, so this does not throw. Any other response is used as the session for
        ' GetProjectList.
        If response Is Nothing Or response = "connectionerror" Then
            MsgBox("Connection to RSF is not established. Please check your Internet connection and try again.", MsgBoxStyle.Information, "CoolSim Error")
            Return
        End If
        If response = "loginerror" Then
            MsgBox("Connection to RSF is not established. Please check your RSF username and password and try again.", MsgBoxStyle.Information, "CoolSim Error")
            Return
        End If
        Dim arrayProjectList As ArrayList = rsf.GetProjectList(response, True)
        arrayProjectList.Sort()
        For Each project As Object In arrayProjectList
            ' An empty SimName lists every project. Otherwise an entry is kept when it contains
            ' SimName anywhere, with a case-sensitive match; for example, "rack" keeps
            ' "rack_A,..." and "myrack2" but not "Rack3".
            If SimUserModule.SimName = "" Or CStr(project).Contains(SimUserModule.SimName) Then
                statusList.Items.Add(project)
            End If
        Next
    End Sub

End Class
