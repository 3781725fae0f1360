Imports System.Windows.Forms

Public Class ContactInfoForm

    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Long, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Long) As Long

    Private Sub closeBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Setting DialogResult on a form shown with ShowDialog closes it and returns OK to the
        ' caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Clicking the label builds a mailto address from its text and passes it to ShellDoc.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        ShellDoc("mailto:" & Label2.Text)
    End Sub

    'Opens a document or address through the desktop's opener.
    Public Sub ShellDoc(ByVal sDocName As String)
        Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(sDocName)
    End Sub

    Private Sub Label2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label2.MouseMove
        ' The hand cursor shows that the label can be clicked.
        Label2.Cursor = Cursors.Hand
    End Sub

    ''' <summary>
    ''' This is the wired handler for the button; it forwards to closeBttn_Click, which has no
    ''' Handles clause.
    ''' </summary>
    Private Sub closeBttn_Click_1(sender As Object, e As EventArgs) Handles closeBttn.Click
        closeBttn_Click(sender, e)
    End Sub

    Private Sub Form14_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The ratio keeps the aspect: a 400x300 form with vert_ratio 1.5 becomes 600x450, so
        ' horz_ratio becomes 1.5.
        Dim ratio As Double = Me.Width / Me.Height
        Me.Height *= vert_ratio
        Dim oldWidth As Object = Me.Width
        Me.Width = Me.Height * ratio
        horz_ratio = CDbl(Me.Width / oldWidth)

        Dim sz As System.Drawing.Size
        ' Equal minimum and maximum sizes lock the scaled size.
        sz.Width = Me.Size.Width : sz.Height = Me.Size.Height
        Me.MinimumSize = sz
        Me.MaximumSize = sz
        Dim ctrl As Windows.Forms.Control
        For Each ctrl In Me.Controls
            Dim f As Font = ctrl.Font
            ' Each direct child control is scaled by both ratios.
            ctrl.Scale(horz_ratio, vert_ratio)
        Next
        Dim fontSize As Double = Me.Font.SizeInPoints
        ' The form font follows only the horizontal ratio.
        fontSize = fontSize * horz_ratio
        Me.Font = New Font(Me.Font.FontFamily, (fontSize))

    End Sub

End Class
