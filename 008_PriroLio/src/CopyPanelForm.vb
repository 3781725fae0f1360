''' <summary>
''' Dialog with copy/move options and x, y, z unit lists that reports OK or Cancel through
''' DialogResult. On load it scales its height by the shared vert_ratio while keeping its aspect
''' ratio. It then stores the matching width factor in the shared horz_ratio, scales its controls
''' and font by both factors, and resets the unit lists to ldUnit.
''' </summary>
Public Class CopyPanelForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Form5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim ratio As Double
    ' The ratio is taken before resizing so the width can be rebuilt from the new height. For
    ' example, 400x300 with vert_ratio 1.5 gives height 450, width 600 and horz_ratio 1.5.
    ratio = Me.Width / Me.Height

    Me.Height = Me.Height * vert_ratio
    Dim olw As Integer
    olw = Me.Width
    Me.Width = Me.Height * ratio
    ' horz_ratio must be set here, before the control and font scaling below reads it.
    horz_ratio = Me.Width / olw

    Dim tempSize As System.Drawing.Size
    tempSize.Width = Me.Size.Width
    tempSize.Height = Me.Size.Height
    ' Equal minimum and maximum sizes lock the form at its scaled size.
    Me.MinimumSize = tempSize
    Me.MaximumSize = tempSize

    Dim ctrl As System.Windows.Forms.Control
    For Each ctrl In Controls
      Dim fnt As System.Drawing.Font = ctrl.Font
      ctrl.Scale(horz_ratio, vert_ratio)
    Next ctrl
    Dim fontSize As Double = Me.Font.SizeInPoints
    fontSize = fontSize * horz_ratio
    Me.Font = New System.Drawing.Font(Me.Font.FontFamily, CType(fontSize, Single))

    ' ldUnit must be a valid index for each list, or the assignment throws.
    xDistUnit.SelectedIndex = ldUnit
    yDistUnit.SelectedIndex = ldUnit
    zDistUnit.SelectedIndex = ldUnit
    tempx = 0
    tempy = 0
    tempz = 0
  End Sub

    Private Sub aaplyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aaplyBttn.Click
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub mvBttn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mvBttn.CheckedChanged

    End Sub

    Private Sub cpBttn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cpBttn.CheckedChanged
        If (cpBttn.Checked = True) Then
        End If
    End Sub

    Dim tempx, tempy, tempz As Integer

    Private Sub xDistUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xDistUnit.SelectedIndexChanged
    End Sub

    Private Sub yDistUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles yDistUnit.SelectedIndexChanged
    End Sub

    Private Sub zDistUnit_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zDistUnit.SelectedIndexChanged
    End Sub
End Class
