''' <summary>
''' Shows a guide picture for the duct layout. The caller sets Direction before showing the form. On
''' Load, "X" shows only PBoxDuctX and "Z" shows only pBoxDuctZ, and any other value leaves both
''' picture boxes as designed.
''' </summary>
Public Class GuideMeForDuctForm
    Private m_Direction As String
    Public Property Direction() As String
        Get
            Return m_Direction
        End Get
        Set(ByVal value As String)
            m_Direction = value
        End Set
    End Property

    Private Sub GuideMeForDuctForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Direction = "X" Then
            PBoxDuctX.Visible = True
            pBoxDuctZ.Visible = False
        End If
        If Direction = "Z" Then
            PBoxDuctX.Visible = False
            pBoxDuctZ.Visible = True
        End If
    End Sub
End Class
