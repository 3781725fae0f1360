''' <summary>
''' Edits the room's tile leakage: off, a percentage of the downflow CRAC airflow, or a flow per
''' floor area. MainWindow passes its TileLekageVO in and keeps the values on OK.
''' </summary>
Public Class TileLeakageForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds its controls in code, then on Load copies the leakage object's flags, numbers and
    ''' unit into them and enables the inputs only while the leakage box is checked. Only the OK
    ''' handler writes anything back, and it writes all six values at once. Cancel has no handler,
    ''' so it leaves the object as it was.
    ''' </summary>
    Friend WithEvents leakageCheck As System.Windows.Forms.CheckBox
    Friend WithEvents percentBttn As System.Windows.Forms.RadioButton
    Friend WithEvents areaBttn As System.Windows.Forms.RadioButton
    Friend WithEvents percentInput As System.Windows.Forms.TextBox
    Friend WithEvents areaInput As System.Windows.Forms.TextBox
    Friend WithEvents areaUnit As System.Windows.Forms.ComboBox
    Friend WithEvents okBttn As System.Windows.Forms.Button
    Private m_leakage As TileLekageVO

    Public Sub New(ByVal leakage As TileLekageVO)
        MyBase.New()
        m_leakage = leakage
        Me.Text = "Tile Leakage"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(330, 170)
        leakageCheck = New System.Windows.Forms.CheckBox
        leakageCheck.Text = "Include leakage through the tiles"
        leakageCheck.Location = New System.Drawing.Point(16, 12)
        leakageCheck.Size = New System.Drawing.Size(300, 20)
        percentBttn = New System.Windows.Forms.RadioButton
        percentBttn.Text = "% of CRAC airflow"
        percentBttn.Location = New System.Drawing.Point(16, 44)
        percentBttn.Size = New System.Drawing.Size(150, 20)
        percentInput = New System.Windows.Forms.TextBox
        percentInput.Location = New System.Drawing.Point(172, 44)
        percentInput.Size = New System.Drawing.Size(60, 20)
        areaBttn = New System.Windows.Forms.RadioButton
        areaBttn.Text = "Flow per floor area"
        areaBttn.Location = New System.Drawing.Point(16, 76)
        areaBttn.Size = New System.Drawing.Size(150, 20)
        areaInput = New System.Windows.Forms.TextBox
        areaInput.Location = New System.Drawing.Point(172, 76)
        areaInput.Size = New System.Drawing.Size(60, 20)
        areaUnit = New System.Windows.Forms.ComboBox
        areaUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        areaUnit.Items.AddRange(New Object() {"CFM/ft2", "m3/s-m2"})
        areaUnit.Location = New System.Drawing.Point(238, 76)
        areaUnit.Size = New System.Drawing.Size(80, 21)
        okBttn = New System.Windows.Forms.Button
        okBttn.Text = "OK"
        okBttn.Location = New System.Drawing.Point(144, 128)
        ' Cancel needs no handler: its DialogResult closes the dialog, and as CancelButton it also
        ' answers Escape.
        Dim cancelBttn As New System.Windows.Forms.Button
        cancelBttn.Text = "Cancel"
        cancelBttn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        cancelBttn.Location = New System.Drawing.Point(236, 128)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {leakageCheck, percentBttn, percentInput, areaBttn, areaInput, areaUnit, okBttn, cancelBttn})
        ' As AcceptButton, Enter runs okBttn_Click; okBttn has no DialogResult of its own, so the
        ' dialog closes only when that handler reaches its last line.
        Me.AcceptButton = okBttn
        Me.CancelButton = cancelBttn
    End Sub

    Private Sub TileLeakageForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only a flag of exactly 1 counts as on. The area button is chosen only when
        ' VolumetricFlowrateFlag is 1, and the percent button otherwise, so FlowrateFlag is never
        ' read.
        leakageCheck.Checked = (m_leakage.LeakageFlag = 1)
        areaBttn.Checked = (m_leakage.VolumetricFlowrateFlag = 1)
        percentBttn.Checked = Not areaBttn.Checked
        percentInput.Text = m_leakage.Flowrate
        areaInput.Text = m_leakage.VolumetricFlowrate
        ' Index 0 is "CFM/ft2" and 1 is "m3/s-m2", in the order added above; a stored value
        ' outside -1 to 1 makes SelectedIndex throw.
        areaUnit.SelectedIndex = m_leakage.VolumetricFlowrateUnit
        ' Called directly because setting Checked raises CheckedChanged only on a change, so an
        ' unchecked start would leave the inputs enabled.
        leakageCheck_CheckedChanged(sender, e)
    End Sub

    Private Sub leakageCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles leakageCheck.CheckedChanged
        percentBttn.Enabled = leakageCheck.Checked
        areaBttn.Enabled = leakageCheck.Checked
        percentInput.Enabled = leakageCheck.Checked
        areaInput.Enabled = leakageCheck.Checked
        areaUnit.Enabled = leakageCheck.Checked
    End Sub

    ''' <summary>
    ''' CDbl throws on text that is not a number, before anything is stored.
    ''' </summary>
    Private Sub okBttn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles okBttn.Click
        ' Both boxes are parsed whatever mode is chosen, so a disabled or unused box still needs a
        ' number before OK succeeds.
        Dim percent As Double = CDbl(percentInput.Text)
        Dim perArea As Double = CDbl(areaInput.Text)
        ' With leakage on and the area button chosen this gives 1, 0, 1. With leakage off all
        ' three flags are 0, but both numbers and the unit are still saved.
        m_leakage.LeakageFlag = IIf(leakageCheck.Checked, 1, 0)
        m_leakage.FlowrateFlag = IIf(leakageCheck.Checked And percentBttn.Checked, 1, 0)
        m_leakage.VolumetricFlowrateFlag = IIf(leakageCheck.Checked And areaBttn.Checked, 1, 0)
        m_leakage.Flowrate = percent
        m_leakage.VolumetricFlowrate = perArea
        m_leakage.VolumetricFlowrateUnit = areaUnit.SelectedIndex
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
