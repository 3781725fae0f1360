''' <summary>
''' Resizes the form on load so its height follows vert_ratio while its width-to-height proportion
''' is kept. The resulting width change is stored in horz_ratio, and every child control and the
''' form font are then scaled by these ratios. Minimum and maximum size are pinned to the new size,
''' so the user cannot resize it.
''' </summary>
Public Class SimProgressForm

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Scale the form according to the available resolution
        Dim AspectRatio As Double

        AspectRatio = CType(Me.Width, Double) / CType(Me.Height, Double)

        Me.Height = CInt((CType(Me.Height, Double)) * vert_ratio)
        Dim old_width = Me.Width
        Me.Width = CInt((CType(Me.Height, Double)) * AspectRatio)
        ' Example: a 400x300 form with vert_ratio 1.5 becomes 450 high and 600 wide, so horz_ratio
        ' becomes 1.5.
        horz_ratio = Me.Width / old_width

        Dim FormSize As System.Drawing.Size
        FormSize.Width = Me.Size.Width
        FormSize.Height = Me.Size.Height
        Me.MinimumSize = FormSize
        Me.MaximumSize = FormSize

        Dim control As Control
        For Each control In Me.Controls
            Dim buf_font As System.Drawing.Font = control.Font
            control.Scale(CType(horz_ratio, Single), CType(vert_ratio, Single))
        Next control

        Dim buf_size As Double

        buf_size = Me.Font.SizeInPoints
        buf_size *= horz_ratio
        Me.Font = New System.Drawing.Font(Me.Font.FontFamily, CType(buf_size, Single))

    End Sub
End Class
