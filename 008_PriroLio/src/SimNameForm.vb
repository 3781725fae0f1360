''' <summary>
''' Modal dialog that reports OK or Cancel through DialogResult. On load it scales itself the same
''' way CopyPanelForm does, using vert_ratio and overwriting the shared horz_ratio.
''' </summary>
Public Class SimNameForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub applyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles applyBttn.Click
        ' Setting DialogResult closes the form when it is shown modally and hands the choice to
        ' the caller.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Form6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim ratio As Double
    ratio = Me.Width / Me.Height

    Me.Height = Me.Height * vert_ratio
    Dim olw As Object
    olw = Me.Width
    Me.Width = Me.Height * ratio
    ' horz_ratio becomes new width over old width, matching the aspect-kept height change.
    horz_ratio = Me.Width / olw

    Dim tempSize As System.Drawing.Size
    tempSize.Width = Me.Size.Width
    tempSize.Height = Me.Size.Height
    Me.MinimumSize = tempSize
    Me.MaximumSize = tempSize

    Dim ctrl As System.Windows.Forms.Control
    For Each ctrl In Controls
      Dim fnt As System.Drawing.Font = ctrl.Font
      ctrl.Scale(horz_ratio, vert_ratio)
    Next ctrl
    ' Font size follows horz_ratio alone, so text grows with the width.
    Dim fontSize As Double = Me.Font.SizeInPoints
    fontSize = fontSize * horz_ratio
    Me.Font = New System.Drawing.Font(Me.Font.FontFamily, CType(fontSize, Single))

  End Sub
End Class
