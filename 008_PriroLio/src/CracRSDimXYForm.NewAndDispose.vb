' Partial form whose constructor builds the designer controls and whose Dispose override frees the
' component container before base cleanup.
Partial Public Class CracRSDimXYForm
    Inherits System.Windows.Forms.Form

    Sub New()
        InitializeComponent()
    End Sub

    Dim flag As Boolean = False
    Dim Delta_x As Double = 0
    Dim Delta_z As Double = 0
    Public update_crack As Boolean = False

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is freed only on explicit disposal, but the base Dispose always
        ' runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
