' Runs a dialog where the user gives either a density or an altitude, each in a chosen unit, and
' writes the choice back to shared DensityModule fields when Apply is pressed. On load it resizes
' itself by shared ratios and fills its inputs from DensityModule. denU and hghU remember which
' unit the text boxes currently hold, so the unit-change handlers can convert the text in place.
' Entering or leaving the height box turns the altitude into km, passes it through
' returnTheDensity and shows the result in the density unit chosen.
Imports PriroLio.VertHorzRatioModule
Imports PriroLio.DensityModule
Imports System.Windows.Forms

Public Class DensitySpeciForm
    ''' <summary>
    ''' Index of the unit the density text is expressed in: 0 for USCU, 1 for SI.
    ''' </summary>
    Dim denU As Integer
    ''' <summary>
    ''' Index of the unit the height text is expressed in: 0 m, 1 km, 2 ft, 3 mi.
    ''' </summary>
    Dim hghU As Integer

    Dim den As Double
    Dim hgh As Double

    ''' <summary>
    ''' Takes altitude in km. At ht = 0 the ratio is 44.33 / 42.2665 ≈ 1.0488, and raised to 4.255
    ''' it gives about 1.225.
    ''' </summary>
    Public Function returnTheDensity(ByVal ht As Double) As Double
        Dim den As Double
        den = ((44.33 - ht) / 42.2665) ^ 4.255

        Return den
    End Function

    ''' <summary>
    ''' The altitude is checked in km whatever unit was typed. For example, 40000 ft becomes 12.192
    ''' km and is refused, and the dialog stays open because DialogResult is left unset.
    ''' </summary>
    Private Sub applyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles applyBttn.Click
        DensityModule.method = densityBttn.Checked
        density = CDbl(densityInput.Text)
        denunit = densityUnit.SelectedIndex

        Dim ht As Double

        ht = CDbl(heightInput.Text)
        ht = Me.returnToKm(ht, heightUnit.SelectedIndex)
        If ht > 10 Then
            MsgBox("Specified Altitude is is too large", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The height is stored as typed, not in km, and hghunit on the next line records its unit.
        DensityModule.height = CDbl(heightInput.Text)
        hghunit = heightUnit.SelectedIndex
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' vert_ratio is read and horz_ratio is written here, so later forms can use the horizontal
    ''' factor this one produced.
    ''' </summary>
    Private Sub Form15_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aspect_ratio As Double = Me.Width / Me.Height
        Me.Height *= vert_ratio
        Dim temp As Object = Me.Width
        ' Width follows the new height at the old aspect ratio, and horz_ratio is the resulting
        ' width growth.
        Me.Width = Me.Height * aspect_ratio
        horz_ratio = Me.Width / temp
        With Me
            ' Setting both minimum and maximum to the current size stops the user from resizing.
            .MinimumSize = .Size
            .MaximumSize = .Size
        End With
        Dim objCtrl As Control
        For Each objCtrl In Me.Controls
            Dim sOrgFont As Font
            sOrgFont = objCtrl.Font
            objCtrl.Scale(horz_ratio, vert_ratio)
        Next
        'Attempt to scale the font of the form
        Dim currentSize As Double = Me.Font.SizeInPoints
        currentSize *= horz_ratio
        Me.Font = New System.Drawing.Font(Me.Font.FontFamily, _
                                          CType(currentSize, Single))

        densityBttn.Checked = DensityModule.method
        altitudeBttn.Checked = Not (DensityModule.method)
        If densityBttn.Checked = True Then
            densityInput.Enabled = True
            densityUnit.Enabled = True
            heightInput.Enabled = False
            heightUnit.Enabled = False

            ' The units are set before the text, then denU and hghU are synced afterwards, so the
            ' unit-change handlers fire while the fields still hold their old values.
            densityUnit.SelectedIndex = DensityModule.denunit
            densityInput.Text = DensityModule.density
            heightUnit.SelectedIndex = DensityModule.hghunit
            heightInput.Text = DensityModule.height
        Else
            densityInput.Enabled = False
            densityUnit.Enabled = False
            heightInput.Enabled = True
            heightUnit.Enabled = True

            densityUnit.SelectedIndex = DensityModule.denunit
            densityInput.Text = DensityModule.density
            heightUnit.SelectedIndex = DensityModule.hghunit
            heightInput.Text = DensityModule.height
        End If

        ' Records the unit the loaded text is now in, as the source unit for the next conversion.
        Me.denU = densityUnit.SelectedIndex
        Me.hghU = heightUnit.SelectedIndex

    End Sub

    ''' <summary>
    ''' Runs whenever the button's state changes, checked or not, without reading Checked.
    ''' </summary>
    Private Sub densityBttn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles densityBttn.CheckedChanged
        densityInput.Enabled = True
        densityUnit.Enabled = True
        heightInput.Enabled = False
        heightUnit.Enabled = False
    End Sub

    Private Sub altitudeBttn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles altitudeBttn.CheckedChanged
        densityInput.Enabled = False
        densityUnit.Enabled = False
        heightInput.Enabled = True
        heightUnit.Enabled = True
    End Sub

    ''' <summary>
    ''' Converts the displayed value from unit denU into the newly chosen unit, then makes that unit
    ''' current.
    ''' </summary>
    Private Sub densityUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles densityUnit.SelectedIndexChanged
        Dim newDenU As Integer = densityUnit.SelectedIndex
        Select Case newDenU
            Case 0   'Convert to USCU
                If denU = 0 Then
                    densityInput.Text = CDbl(Me.densityInput.Text)
                End If
                If denU = 1 Then
                    densityInput.Text = 0.06242586928022973 * Me.densityInput.Text
                End If
            Case 1   'Convert to SI
                If denU = 0 Then
                    densityInput.Text = 16.019 * Me.densityInput.Text
                End If

                If denU = 1 Then
                    densityInput.Text = CDbl(Me.densityInput.Text)
                End If

                ' SI values are cut to 3 decimals before the general 5-decimal rounding at the
                ' end.
                densityInput.Text = Math.Round(CDbl(Me.densityInput.Text), 3)

        End Select

        denU = newDenU

        densityInput.Text = Math.Round(CDbl(Me.densityInput.Text), 5)
    End Sub

    ''' <summary>
    ''' Converts from hghU into the chosen unit. For example, 2 km changed to feet gives 3280.84 × 2
    ''' = 6561.68, rounded to 2 decimals in that case and to 5 below.
    ''' </summary>
    Private Sub heightUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles heightUnit.SelectedIndexChanged
        Dim hu As Integer = heightUnit.SelectedIndex
        Select Case hu
            Case 0 'Convert to m
                If hghU = 0 Then Me.heightInput.Text = CDbl(Me.heightInput.Text)
                If hghU = 1 Then Me.heightInput.Text = 1000 * Me.heightInput.Text
                If hghU = 2 Then Me.heightInput.Text = 0.3048 * Me.heightInput.Text
                If hghU = 3 Then Me.heightInput.Text = 1609.344 * Me.heightInput.Text
            Case 1    'Convert to km
                If hghU = 0 Then Me.heightInput.Text = 0.001 * Me.heightInput.Text
                If hghU = 1 Then Me.heightInput.Text = 1 * Me.heightInput.Text
                If hghU = 2 Then Me.heightInput.Text = 0.00030480000000000004 * Me.heightInput.Text
                If hghU = 3 Then Me.heightInput.Text = 1.609344 * Me.heightInput.Text
            Case 2   ' To Feet
                If hghU = 0 Then Me.heightInput.Text = 3.280839895013123 * CDbl(Me.heightInput.Text)
                If hghU = 1 Then Me.heightInput.Text = 3280.839895013123 * CDbl(Me.heightInput.Text)
                If hghU = 2 Then Me.heightInput.Text = 1 * CDbl(Me.heightInput.Text)
                If hghU = 3 Then Me.heightInput.Text = 5280 * CDbl(Me.heightInput.Text)
                Me.heightInput.Text = Math.Round(CDbl(Me.heightInput.Text), 2)
            Case 3   'To miles
                If hghU = 0 Then Me.heightInput.Text = 0.0006213711922373339 * CDbl(Me.heightInput.Text)
                If hghU = 1 Then Me.heightInput.Text = 0.621371192237334 * CDbl(Me.heightInput.Text)
                If hghU = 2 Then Me.heightInput.Text = 0.0001893939393939394 * CDbl(Me.heightInput.Text)
                If hghU = 3 Then Me.heightInput.Text = 1 * CDbl(Me.heightInput.Text)
        End Select
        ' This must come after the conversion so that the next change treats the new unit as its
        ' source.
        hghU = hu
        Me.heightInput.Text = Math.Round(CDbl(Me.heightInput.Text), 5)

    End Sub


    ''' <summary>
    ''' Converts from the unit index used by heightUnit into km. An index outside 0 to 3 returns the
    ''' value unchanged.
    ''' </summary>
    Public Function returnToKm(ByVal dist As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0   ' m to km
                dist = 0.001 * dist
            Case 1   'km to km
                dist = 1 * dist
            Case 2   'feet to km
                dist = 0.00030480000000000004 * dist
            Case 3   'mile to km
                dist = 1.609344 * dist
        End Select
        Return dist
    End Function

    Private Sub heightInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles heightInput.KeyDown
        If e.KeyValue = Keys.Enter Then
            ' Enter recomputes the density from the current altitude. At 0 m with USCU chosen,
            ' 1.225 × 0.0624259 gives about 0.07647.
            densityInput.Text = returnDenusingUnit(returnTheDensity(returnToKm(CDbl(Me.heightInput.Text), Me.heightUnit.SelectedIndex)), Me.densityUnit.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Takes the density in the SI scale that returnTheDensity yields. USCU results are rounded to
    ''' 5 decimals and SI results to 3, and other indexes pass through unrounded.
    ''' </summary>
    Public Function returnDenusingUnit(ByVal den As Double, ByVal denu As Integer) As Double
        Select Case denu
            Case 0   'To USCU
                den = 0.06242586928022973 * den
                den = Math.Round(den, 5)
            Case 1    'SI
                den = 1 * den
                den = Math.Round(den, 3)
        End Select
        Return den
    End Function

    ''' <summary>
    ''' Does the same recomputation as pressing Enter, so the density stays in step when focus
    ''' leaves the height box.
    ''' </summary>
    Private Sub heightInput_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles heightInput.Leave
        densityInput.Text = returnDenusingUnit(returnTheDensity(returnToKm(CDbl(Me.heightInput.Text), Me.heightUnit.SelectedIndex)), Me.densityUnit.SelectedIndex)
    End Sub

End Class
