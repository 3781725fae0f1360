' Builds the form's controls in the constructor and, on disposal, releases the components
' container before passing disposal on to the base Form.
Partial Public Class CracRSDimXZForm
    Inherits System.Windows.Forms.Form

    Private flag As Boolean = False
    Private Delta_x As Double = 0
    Private Delta_z As Double = 0

    Dim update_crack As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit dispose; when disposing is False, only the
        ' base Form's cleanup runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
