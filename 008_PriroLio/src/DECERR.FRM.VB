Public Class IntersectChkFailForm

    Dim ObjMain As New MainWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Structure RECT
        Dim left As Integer
        Dim top As Integer
        Dim right As Integer
        Dim bottom As Integer
    End Structure

    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByRef lParam As RECT) As Integer
    End Function

    Private Sub Form9_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Load MYForm resizing code
        'modified 100601
        Dim rat As Double = CDbl(Me.Width / Me.Height)
        Me.Height *= vert_ratio
        Dim oldWidth As Object = Me.Width
        Me.Width = Me.Height * rat
        horz_ratio = Me.Width / oldWidth
        Dim l_ctrl As Control
        Dim l_font As Font
        MinimumSize = New Size(Size.Width, Size.Height)
        MaximumSize = New Size(Size.Width, Size.Height)
        For Each l_ctrl In Me.Controls()
            l_font = l_ctrl.Font
            l_ctrl.Scale(CSng(horz_ratio), CSng(vert_ratio))
        Next
        Dim temp As Double
        temp = Me.Font.SizeInPoints
        temp *= horz_ratio
        Me.Font = New Font(Me.Font.FontFamily, CSng(temp))
    End Sub

    Function GetListViewSubItem(
        ByVal listView1 As ListView, ByVal pt As Point) As Integer

        Dim selectedLvi As ListViewItem = listView1.GetItemAt(pt.X, pt.Y)
        If selectedLvi Is Nothing AndAlso listView1.SelectedItems.Count > 0 Then selectedLvi = listView1.SelectedItems(0)
        Dim selectedSubItem As Integer = -1
        Dim selectedLvsi As ListViewItem.ListViewSubItem = Nothing
        If selectedLvi IsNot Nothing Then
            For j As Integer = 1 To selectedLvi.SubItems.Count - 1
                selectedLvsi = selectedLvi.SubItems(j)
                Dim lvsiRect As RECT = Nothing
                lvsiRect.top = j
                lvsiRect.left = 0
                Dim success As Integer = SendMessage(listView1.Handle, &H1038, selectedLvi.Index, lvsiRect)
                If pt.X < lvsiRect.left Then
                    selectedLvsi = selectedLvi.SubItems(0)
                    selectedSubItem = 0
                    Exit For
                ElseIf pt.X >= lvsiRect.left And pt.X <= lvsiRect.right Then
                    selectedSubItem = j
                    Exit For
                Else
                    selectedLvsi = Nothing
                End If
            Next
        End If
        If selectedLvsi Is Nothing OrElse selectedLvi Is Nothing Then
            selectedSubItem = -1
        End If
        Return selectedSubItem
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Close()
    End Sub

    Private Sub intersectList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intersectList.MouseUp
        Dim obMain As Form
        Dim selectedSubItem As Integer
        selectedSubItem = GetListViewSubItem(intersectList, _
            New Point(e.X, e.Y))
        For i As Integer = 0 To intersectList.Items.Count - 1
            If intersectList.Items(i).Selected Then
                If selectedSubItem = 0 Or selectedSubItem = 2 Then
                    For Each obMain In Application.OpenForms
                        If obMain.Name = "MainWindow" Then
                            ObjMain = obMain
                            ObjMain.HighLightTheObject(intersectList.Items(i).SubItems(selectedSubItem).Text, intersectList.Items(i).SubItems(selectedSubItem + 1).Text)
                        End If
                    Next

                End If
            End If
        Next
    End Sub

End Class
