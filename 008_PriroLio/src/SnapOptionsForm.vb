''' <summary>
''' Asks for the snap steps along X, Y and Z; MainWindow reads the boxes and their units on OK.
''' </summary>
Public Class SnapOptionsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The fields are Friend so that MainWindow can read them. Each text box pairs with the unit
    ''' box on the same row.
    ''' </summary>
    Friend WithEvents xVal As System.Windows.Forms.TextBox
    Friend WithEvents yVal As System.Windows.Forms.TextBox
    Friend WithEvents zVal As System.Windows.Forms.TextBox
    Friend WithEvents xvalUnit As System.Windows.Forms.ComboBox
    Friend WithEvents yvalUnit As System.Windows.Forms.ComboBox
    Friend WithEvents zvalUnit As System.Windows.Forms.ComboBox

    Public Sub New()
        MyBase.New()
        Me.Text = "Snap Options"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(280, 160)
        xVal = New System.Windows.Forms.TextBox
        yVal = New System.Windows.Forms.TextBox
        zVal = New System.Windows.Forms.TextBox
        xvalUnit = New System.Windows.Forms.ComboBox
        yvalUnit = New System.Windows.Forms.ComboBox
        zvalUnit = New System.Windows.Forms.ComboBox
        ' These are parallel arrays: index i ties a row's name, text box and unit box together, so
        ' row 0 is X and row 2 is Z.
        Dim boxes() As System.Windows.Forms.TextBox = {xVal, yVal, zVal}
        Dim units() As System.Windows.Forms.ComboBox = {xvalUnit, yvalUnit, zvalUnit}
        Dim names() As String = {"X", "Y", "Z"}
        Dim i As Integer
        For i = 0 To 2
            Dim lbl As New System.Windows.Forms.Label
            lbl.Text = names(i)
            ' Rows are 32 pixels apart. The Z row (i = 2) puts its box at y 80 and its label at y
            ' 84; the label sits 4 pixels lower so its text lines up with the box.
            lbl.Location = New System.Drawing.Point(16, 20 + i * 32)
            lbl.Size = New System.Drawing.Size(40, 20)
            boxes(i).Location = New System.Drawing.Point(64, 16 + i * 32)
            boxes(i).Size = New System.Drawing.Size(96, 20)
            ' Each step starts as "1" in feet, because SelectedIndex 0 picks the first unit. The
            ' text is free text, and nothing here checks that it is a number.
            boxes(i).Text = "1"
            ' DropDownList stops typing, so each unit is always one of the five listed items.
            units(i).DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            units(i).Items.AddRange(New Object() {"feet", "inch", "m", "cm", "mm"})
            units(i).SelectedIndex = 0
            units(i).Location = New System.Drawing.Point(172, 16 + i * 32)
            units(i).Size = New System.Drawing.Size(88, 21)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {lbl, boxes(i), units(i)})
        Next
        ' The buttons are locals with no click handlers. Their DialogResult alone closes the form,
        ' with no check of the values.
        Dim okBttn As New System.Windows.Forms.Button
        Dim cancelBttn As New System.Windows.Forms.Button
        okBttn.Text = "OK"
        cancelBttn.Text = "Cancel"
        okBttn.DialogResult = System.Windows.Forms.DialogResult.OK
        cancelBttn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        okBttn.Location = New System.Drawing.Point(64, 120)
        cancelBttn.Location = New System.Drawing.Point(164, 120)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {okBttn, cancelBttn})
        Me.AcceptButton = okBttn
        Me.CancelButton = cancelBttn
    End Sub

End Class
