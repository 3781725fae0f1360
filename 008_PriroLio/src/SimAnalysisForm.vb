''' <summary>
''' Asks for the mesh of a run. It starts on SimMeshTypeModule.sim_mesh_type and stores the
''' choice there on OK: 0 coarse, 1 medium, 2 fine.
''' </summary>
Public Class SimAnalysisForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents coarseMesh As System.Windows.Forms.RadioButton
    Friend WithEvents medMesh As System.Windows.Forms.RadioButton
    Friend WithEvents fineMesh As System.Windows.Forms.RadioButton
    Friend WithEvents okBttn As System.Windows.Forms.Button
    Friend WithEvents cancelBttn As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.Text = "Simulation Analysis"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(260, 150)
        coarseMesh = New System.Windows.Forms.RadioButton
        medMesh = New System.Windows.Forms.RadioButton
        fineMesh = New System.Windows.Forms.RadioButton
        coarseMesh.Text = "Coarse Mesh"
        medMesh.Text = "Medium Mesh"
        fineMesh.Text = "Fine Mesh"
        coarseMesh.Location = New System.Drawing.Point(24, 16)
        medMesh.Location = New System.Drawing.Point(24, 44)
        fineMesh.Location = New System.Drawing.Point(24, 72)
        okBttn = New System.Windows.Forms.Button
        cancelBttn = New System.Windows.Forms.Button
        okBttn.Text = "OK"
        cancelBttn.Text = "Cancel"
        okBttn.Location = New System.Drawing.Point(40, 112)
        cancelBttn.Location = New System.Drawing.Point(140, 112)
        ' Only Cancel gets a DialogResult here. OK gets its result in okBttn_Click after
        ' sim_mesh_type is written, so the value is stored before the dialog closes.
        cancelBttn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.AddRange(New System.Windows.Forms.Control() {coarseMesh, medMesh, fineMesh, okBttn, cancelBttn})
        ' Enter clicks okBttn, so it runs the same handler as a mouse click. Escape clicks
        ' cancelBttn, which closes the dialog and leaves sim_mesh_type as it was.
        Me.AcceptButton = okBttn
        Me.CancelButton = cancelBttn
    End Sub

    Private Sub SimAnalysisForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any value other than 1 or 2 falls to coarse, so the dialog always opens with one button
        ' checked. For example, a sim_mesh_type of 5 opens on coarse, and OK then writes 0.
        Select Case SimMeshTypeModule.sim_mesh_type
            Case 1
                medMesh.Checked = True
            Case 2
                fineMesh.Checked = True
            Case Else
                coarseMesh.Checked = True
        End Select
    End Sub

    Private Sub okBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles okBttn.Click
        ' The three buttons share the form as their container, so only one can be checked. The
        ' tests run fine, then medium, then coarse as the fallback, so OK always writes 0, 1 or 2.
        If fineMesh.Checked Then
            SimMeshTypeModule.sim_mesh_type = 2
        ElseIf medMesh.Checked Then
            SimMeshTypeModule.sim_mesh_type = 1
        Else
            SimMeshTypeModule.sim_mesh_type = 0
        End If
        ' Setting DialogResult on a modal form closes it, and ShowDialog then returns OK.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
