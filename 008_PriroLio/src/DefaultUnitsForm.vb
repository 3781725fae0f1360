''' <summary>
''' Lets the user pick a default unit for each of seven quantities and stores each choice as an
''' index into that quantity's unit list, in shared variables such as ldUnit and tmUnit. Choosing a
''' quantity in ListBox1 refills ListBox2 with its unit names and selects the stored index. That
''' raises ListBox2's handler, which shows a multiplier and an offset for the unit in the text boxes
''' and writes the index back. The SI and British buttons overwrite every index and re-run the
''' ListBox1 handler to refresh the view. Button1 saves the current pick, converts the
''' AdvPostProModule temperature and pressure ranges into the stored default units, and closes with
''' OK.
''' </summary>
Public Class DefaultUnitsForm
    Inherits System.Windows.Forms.Form
    Dim Length, Temperature, Heatload As Double
    Dim arr As New ArrayList
    Dim id As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The order of items in each list gives each stored index its meaning: for length, index 2 is
    ''' m, so ldUnit = 2 selects m here, and that is the value settoSI writes. Reordering any
    ''' Items.Add call would break the matching Select Case blocks in ListBox2_SelectedIndexChanged,
    ''' Button1_Click and the two conversion methods.
    ''' </summary>
    Public Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim j As Integer
        j = ListBox1.SelectedIndex
        ' Clearing before refilling stops units of different quantities from piling up in one
        ' list, and clearing the text boxes keeps the previous quantity's factors from showing.
        ListBox2.Items.Clear()
        TextBox1.Clear()
        TextBox2.Clear()
        Select Case j
            Case 0
                ListBox2.Items.Add("feet")
                ListBox2.Items.Add("inch")
                ListBox2.Items.Add("m")
                ListBox2.Items.Add("cm")
                ListBox2.Items.Add("mm")
                ' Setting SelectedIndex in code raises ListBox2.SelectedIndexChanged, and that
                ' handler is what fills the text boxes for the stored unit.
                ListBox2.SelectedIndex = ldUnit
            Case 1
                ListBox2.Items.Add("F")
                ListBox2.Items.Add("K")
                ListBox2.Items.Add("C")
                ListBox2.Items.Add("R")
                ListBox2.SelectedIndex = tmUnit
            Case 2
                ListBox2.Items.Add("CFM")
                ListBox2.Items.Add("m3/sec")
                ListBox2.SelectedIndex = frUnit
            Case 3
                ListBox2.Items.Add("kW")
                ListBox2.Items.Add("W")
                ListBox2.Items.Add("lbf-ft/sec")
                ListBox2.Items.Add("hp")
                ListBox2.Items.Add("Btu/h")
                ListBox2.Items.Add("erg/s")
                ' Ton appears only in this capacity list, and in ListBox2_SelectedIndexChanged it
                ' is the capacity unit whose factor is 1.
                ListBox2.Items.Add("Ton")
                ListBox2.SelectedIndex = cpUnit
            Case 4
                ListBox2.Items.Add("kW")
                ListBox2.Items.Add("W")
                ListBox2.Items.Add("lbf-ft/sec")
                ListBox2.Items.Add("hp")
                ListBox2.Items.Add("Btu/h")
                ListBox2.Items.Add("erg/s")
                ListBox2.SelectedIndex = pwUnit
            Case 5
                ListBox2.Items.Add("inches of water")
                ListBox2.Items.Add("Pascal")
                ListBox2.Items.Add("lbf/ft2")
                ListBox2.SelectedIndex = presUnit
            Case 6
                ListBox2.Items.Add("ft/min")
                ListBox2.Items.Add("m/sec")
                ListBox2.Items.Add("ft/sec")
                ' Only indices 0 to 6 are handled; with no quantity selected the index is -1 and
                ' ListBox2 stays empty.
                ListBox2.SelectedIndex = velUnit
        End Select
        
    End Sub

    ''' <summary>
    ''' TextBox1 receives a multiplier and TextBox2 an offset for the picked unit. The numeric
    ''' literals become text through implicit conversion.
    ''' </summary>
    Public Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        Dim i, j As Integer
        i = ListBox1.SelectedIndex
        j = ListBox2.SelectedIndex
        TextBox1.Clear()
        TextBox2.Clear()
        Select Case i
            Case 0
                Select Case j
                    Case 3
                        TextBox1.Text = 0.0328
                        TextBox2.Text = 0
                    Case 2
                        TextBox1.Text = 3.28
                        TextBox2.Text = 0
                    Case 4
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 0.00328
                        TextBox2.Text = 0
                    Case 0
                        TextBox1.Text = 1
                        TextBox2.Text = 0
                    Case 1
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 0.0833
                        TextBox2.Text = 0
                End Select
                ' The stored default is written as soon as a unit is picked, before Button1 or
                ' Button2 is pressed, so Cancel does not bring back the earlier index.
                ldUnit = j
            Case 1
                Select Case j
                    Case 0
                        TextBox1.Text = 1
                        TextBox2.Text = 0
                    Case 1
                        TextBox1.Clear()
                        TextBox2.Clear()
                        ' Temperature is the only quantity that pairs a factor with a nonzero
                        ' offset: K and R share the offset 459.67, and C uses -32.
                        TextBox1.Text = 0.5555
                        TextBox2.Text = 459.67
                    Case 2
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 0.5555
                        TextBox2.Text = -32.0#
                    Case 3
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 1
                        TextBox2.Text = 459.67
                End Select
                tmUnit = j
            Case 2
                Select Case j
                    Case 0
                        TextBox1.Text = 1
                        TextBox2.Text = 0
                    Case 1
                        TextBox1.Text = 2118.88
                        TextBox2.Text = 0
                End Select
                frUnit = j
            Case 3
                Select Case j
                    Case 0
                        ' In the capacity list the factor 1 belongs to Ton at index 6, not to the
                        ' first entry, kW.
                        TextBox1.Text = 3.517
                        TextBox2.Text = 0
                    Case 1
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 3517
                        TextBox2.Text = 0
                    Case 2
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 2595.57
                        TextBox2.Text = 0
                    Case 3
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 4.7128
                        TextBox2.Text = 0
                    Case 4
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 12000.0#
                        TextBox2.Text = 0
                    Case 5
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = "3.517 E+10"
                        TextBox2.Text = 0
                    Case 6
                        TextBox1.Clear()
                        TextBox2.Clear()
                        TextBox1.Text = 1
                        TextBox2.Text = 0

                End Select
                cpUnit = j
            Case 4
                Select Case j
                    Case 0
                        TextBox1.Text = 1.0#
                        TextBox2.Text = 0
                    Case 1
                        TextBox1.Text = 0.001
                        TextBox2.Text = 0

                    Case 2
                        TextBox1.Text = 0.00135
                        TextBox2.Text = 0

                    Case 3
                        TextBox1.Text = 0.7463
                        TextBox2.Text = 0

                    Case 4
                        TextBox1.Text = 0.000293
                        TextBox2.Text = 0

                    Case 5
                        ' Converting this Double to text shows it in exponent form, as 1E-10.
                        TextBox1.Text = 0.0000000001
                        TextBox2.Text = 0

                End Select
                pwUnit = j
            Case 5
                Select Case j
                    Case 0
                        TextBox1.Text = 1.0#
                        TextBox2.Text = 0
                    Case 1
                        TextBox1.Text = 0.004
                        TextBox2.Text = 0
                    Case 2
                        TextBox1.Text = 0.19152
                        TextBox2.Text = 0
                End Select
                presUnit = j
            Case 6
                Select Case j
                    Case 0
                        TextBox1.Text = 1
                        TextBox2.Text = 0
                    Case 1
                        TextBox1.Text = 196.85
                        TextBox2.Text = 0
                    Case 2
                        TextBox1.Text = 60
                        TextBox2.Text = 0
                End Select
                velUnit = j
        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' idQuant is a shared variable that records which quantity was last confirmed. With no
        ' quantity selected, SelectedIndex is -1, no case matches and no stored index changes.
        idQuant = ListBox1.SelectedIndex
        Select Case idQuant
            Case 0
                ldUnit = ListBox2.SelectedIndex
            Case 1
                tmUnit = ListBox2.SelectedIndex
            Case 2
                frUnit = ListBox2.SelectedIndex
            Case 3
                cpUnit = ListBox2.SelectedIndex
            Case 4
                pwUnit = ListBox2.SelectedIndex
            Case 5
                presUnit = ListBox2.SelectedIndex
            Case 6
                velUnit = ListBox2.SelectedIndex
        End Select
        ' These two calls run on every OK, whichever quantity was edited, and only here. The
        ' preset buttons change tmUnit and presUnit without touching the ranges until OK is
        ' pressed.
        ChangeTempForAdvPro(tmUnit)
        ChangePressureForAdvPro(presUnit)

        Me.DialogResult = DialogResult.OK
    End Sub
    ''' <summary>
    ''' Each case passes the old TempUnit into the conversion calls before overwriting it, so the
    ''' assignment to TempUnit must stay last. The four cases differ only in the index they write,
    ''' which always equals DefaultUnit. A value outside 0 to 3 leaves both the range and TempUnit
    ''' unchanged.
    ''' </summary>
    Public Sub ChangeTempForAdvPro(ByVal DefaultUnit As Integer)
        ' A new MainWindow is created here only to call its two conversion methods on the ends of
        ' the range.
        Dim sclass As New MainWindow
        Select Case DefaultUnit
            Case 0
                ' Each end of the range goes through returntokelvinAbsolute with the current
                ' TempUnit, and that result goes through returntempusingUnitAbsolute with the
                ' target index.
                AdvPostProModule.MinTemprature = sclass.returntempusingUnitAbsolute(sclass.returntokelvinAbsolute(AdvPostProModule.MinTemprature, AdvPostProModule.TempUnit), DefaultUnit)
                AdvPostProModule.MaxTemprature = sclass.returntempusingUnitAbsolute(sclass.returntokelvinAbsolute(AdvPostProModule.MaxTemprature, AdvPostProModule.TempUnit), DefaultUnit)
                AdvPostProModule.TempUnit = 0

            Case 1
                AdvPostProModule.MinTemprature = sclass.returntempusingUnitAbsolute(sclass.returntokelvinAbsolute(AdvPostProModule.MinTemprature, AdvPostProModule.TempUnit), DefaultUnit)
                AdvPostProModule.MaxTemprature = sclass.returntempusingUnitAbsolute(sclass.returntokelvinAbsolute(AdvPostProModule.MaxTemprature, AdvPostProModule.TempUnit), DefaultUnit)
                AdvPostProModule.TempUnit = 1
            Case 2
                AdvPostProModule.MinTemprature = sclass.returntempusingUnitAbsolute(sclass.returntokelvinAbsolute(AdvPostProModule.MinTemprature, AdvPostProModule.TempUnit), DefaultUnit)
                AdvPostProModule.MaxTemprature = sclass.returntempusingUnitAbsolute(sclass.returntokelvinAbsolute(AdvPostProModule.MaxTemprature, AdvPostProModule.TempUnit), DefaultUnit)
                AdvPostProModule.TempUnit = 2
            Case 3

                AdvPostProModule.MinTemprature = sclass.returntempusingUnitAbsolute(sclass.returntokelvinAbsolute(AdvPostProModule.MinTemprature, AdvPostProModule.TempUnit), DefaultUnit)
                AdvPostProModule.MaxTemprature = sclass.returntempusingUnitAbsolute(sclass.returntokelvinAbsolute(AdvPostProModule.MaxTemprature, AdvPostProModule.TempUnit), DefaultUnit)
                AdvPostProModule.TempUnit = 3
        End Select


    End Sub
    ''' <summary>
    ''' Branches on the current PressureUnit, scales both ends of the range into DefaultUnit, and
    ''' then records DefaultUnit as the new unit. The factors agree with one another: 249/47.88 ≈
    ''' 5.2005 and 47.88/249 ≈ 0.19229. If the current unit is outside 0 to 2, the values and
    ''' PressureUnit stay untouched.
    ''' </summary>
    Private Sub ChangePressureForAdvPro(ByVal DefaultUnit As Integer)
        'change Pressure 
        Select Case AdvPostProModule.PressureUnit
            Case 0
                If DefaultUnit = 0 Then
                    AdvPostProModule.MinPressure = AdvPostProModule.MinPressure
                    AdvPostProModule.MaxPressure = AdvPostProModule.MaxPressure
                End If
                If DefaultUnit = 1 Then
                    ' Example: a range of 1 to 2 at index 0 (inches of water) becomes 249 to 498
                    ' at index 1 (Pascal).
                    AdvPostProModule.MinPressure = 249 * AdvPostProModule.MinPressure
                    AdvPostProModule.MaxPressure = 249 * AdvPostProModule.MaxPressure
                End If
                If DefaultUnit = 2 Then
                    AdvPostProModule.MinPressure = 5.200501253132832 * AdvPostProModule.MinPressure
                    AdvPostProModule.MaxPressure = 5.200501253132832 * AdvPostProModule.MaxPressure

                End If
                AdvPostProModule.PressureUnit = DefaultUnit
            Case 1
                If DefaultUnit = 0 Then
                    AdvPostProModule.MinPressure = AdvPostProModule.MinPressure / 249
                    AdvPostProModule.MaxPressure = AdvPostProModule.MaxPressure / 249
                End If
                If DefaultUnit = 1 Then
                    AdvPostProModule.MinPressure = AdvPostProModule.MinPressure
                    AdvPostProModule.MaxPressure = AdvPostProModule.MaxPressure
                End If
                If DefaultUnit = 2 Then
                    ' Dividing by 47.88 takes a Pascal value to index 2 (lbf/ft2): 478.8 becomes
                    ' 10.
                    AdvPostProModule.MinPressure = AdvPostProModule.MinPressure / 47.88
                    AdvPostProModule.MaxPressure = AdvPostProModule.MaxPressure / 47.88
                End If
                AdvPostProModule.PressureUnit = DefaultUnit
            Case 2
                If DefaultUnit = 0 Then
                    AdvPostProModule.MinPressure = 0.19228915662650603 * AdvPostProModule.MinPressure
                    AdvPostProModule.MaxPressure = 0.19228915662650603 * AdvPostProModule.MaxPressure
                End If
                If DefaultUnit = 1 Then
                    AdvPostProModule.MinPressure = 47.88 * AdvPostProModule.MinPressure
                    AdvPostProModule.MaxPressure = 47.88 * AdvPostProModule.MaxPressure
                End If
                If DefaultUnit = 2 Then
                    AdvPostProModule.MinPressure = AdvPostProModule.MinPressure
                    AdvPostProModule.MaxPressure = AdvPostProModule.MaxPressure
                End If
                AdvPostProModule.PressureUnit = DefaultUnit
        End Select

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only the dialog result is set here. Indices already written by a ListBox2 selection or
        ' by a preset button stay in place.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Form32_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' The indices follow the list order in ListBox1_SelectedIndexChanged: W, m3/sec, m, C, W,
    ''' m/sec and Pascal for capacity, flow, length, temperature, power, velocity and pressure.
    ''' </summary>
    Private Sub settoSI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles settoSI.Click
        cpUnit = 1
        frUnit = 1
        ldUnit = 2
        tmUnit = 2
        tileszId = 1
        pwUnit = 1
        velUnit = 1
        presUnit = 1
        ' Re-running the ListBox1 handler refills ListBox2 for the quantity currently selected, so
        ' its new stored index and factors appear at once. Other quantities show their new indices
        ' the next time they are selected.
        ListBox1_SelectedIndexChanged(sender, e)

    End Sub

    ''' <summary>
    ''' The indices chosen are Btu/h, CFM, feet, F, Btu/h, lbf/ft2 and ft/sec for capacity, flow,
    ''' length, temperature, power, pressure and velocity. As with settoSI, the AdvPostProModule
    ''' ranges are converted only when Button1 is pressed.
    ''' </summary>
    Private Sub settoBritish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles settoBritish.Click
        cpUnit = 4
        frUnit = 0
        ldUnit = 0
        tmUnit = 0
        tileszId = 0
        pwUnit = 4
        presUnit = 2
        velUnit = 2
        ListBox1_SelectedIndexChanged(sender, e)
    End Sub
End Class
