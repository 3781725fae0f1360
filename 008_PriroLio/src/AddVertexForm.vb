''' <summary>
''' Dialog that confirms or cancels through DialogResult and, on load, scales itself by the shared
''' vert_ratio while keeping its aspect ratio. Loading also stores the resulting width ratio in
''' horz_ratio, scales each child control and the font, and selects the first entry of the three
''' unit lists.
''' </summary>
Public Class AddVertexForm

    Private Sub aaplyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aaplyBttn.Click
        ' Assigning DialogResult closes a modally shown form and hands OK back to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Form7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aspect_ratio As Double

        aspect_ratio = Me.Width / Me.Height
        Me.Height = Me.Height * vert_ratio
        Dim tempwidth = Me.Width
        ' Width follows the new height to keep the aspect ratio, e.g. 400x300 with vert_ratio 1.5
        ' becomes 600x450, giving horz_ratio 1.5.
        Me.Width = Me.Height * aspect_ratio
        horz_ratio = Me.Width / tempwidth

        Dim asize As Size
        asize.Width = Me.Size.Width
        asize.Height = Me.Size.Height
        ' Equal minimum and maximum sizes lock the window at the scaled size.
        Me.MinimumSize = asize
        Me.MaximumSize = asize

        Dim aControl As Control
        For Each aControl In Me.Controls
            Dim afont As Font = aControl.Font
            aControl.Scale(horz_ratio, vert_ratio)
        Next

        Dim oldFontSize As Double = Me.Font.SizeInPoints
        Dim f_size As Double = oldFontSize * horz_ratio
        Me.Font = New Font(Me.Font.FontFamily, CType(f_size, Single))

        Me.blockXUnit.SelectedIndex = 0
        Me.blockYunit.SelectedIndex = 0
        Me.blockZunit.SelectedIndex = 0
    End Sub
End Class
