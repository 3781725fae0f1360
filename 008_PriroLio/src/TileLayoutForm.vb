''' <summary>
''' Edits the X and Z tile offsets, the snap setting and the feet/mm mode, reading and writing them
''' through shared variables declared outside this class. Load copies the stored values into the
''' controls. Pressing Enter in a distance box, or leaving it with a changed value, checks the
''' offset against a limit in feet and commits the distance and unit index together. Changing a unit
''' converts the committed offset into the new unit instead of reinterpreting the typed text. After
''' Load, commit attempts, setting changes and Apply raise Keyhaspressed for subscribers.
''' </summary>
Public Class TileLayoutForm
    ''' <summary>
    ''' Stays False until Load has copied every setting into the controls, so change events fired by
    ''' that copying do not raise Keyhaspressed.
    ''' </summary>
    Dim flag As Boolean = False
    ''' <summary>
    ''' Offsets in feet as they were at load. The Leave handlers compare against these, and nothing
    ''' updates them after a commit.
    ''' </summary>
    Dim templen, tempwid As Double
    ''' <summary>
    ''' Carries no data, so handlers must read the shared settings. Enter in a distance box raises
    ''' it whether the offset was accepted or refused.
    ''' </summary>
    Public Event Keyhaspressed()
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub tilelayoutindex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub Form38_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If the assigned index differs from the current one, the unit handler runs first and
        ' rewrites the stored X distance rounded to 4 places before the next line copies it into
        ' the text.
        Me.tileoffsetxunit.SelectedIndex = tilelayout_xoffsetunit
        Me.tileoffsetxdist.Text = tilelayout_xoffsetdist
        Me.tileoffsetzunit.SelectedIndex = tilelayout_zoffsetunit
        Me.tileoffsetzdist.Text = tilelayout_zoffsetdist
        feetcheckbox.Checked = feetchecbox
        mmcheckbox.Checked = mmchecbox
        snapstatus.Checked = snapcheck

        If snapstatus.Checked = False Then
            snapstatus.Text = "Snap to Grid: Off"
        Else
            snapstatus.Text = "Snap to Grid: On"
        End If
        flag = True
        ' Example: a stored 150 with unit 4 (mm) gives 150 / 304.8 ≈ 0.4921 ft.
        templen = returntofeetindex(tilelayout_xoffsetdist, tilelayout_xoffsetunit)
        tempwid = returntofeetindex(tilelayout_zoffsetdist, tilelayout_zoffsetunit)

    End Sub
    Private Sub tilelayoutcancel_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.Cancel
    End Sub


    Private Sub toleoffsetxdist_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tileoffsetxdist.TextChanged

    End Sub
    ''' <summary>
    ''' Converts a value in unit id to inches. Ids outside 0 to 4 match no case and return 0.
    ''' Example: 2 m gives 2 / 0.3048 * 12 ≈ 78.74 in.
    ''' </summary>
    Function returntoInch(ByVal x As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0  'feet
                returntoInch = 12 * x
            Case 1  'inch
                returntoInch = x
            Case 2  'm
                returntoInch = x / 0.3048 * 12
            Case 3  'cm
                returntoInch = x / 30.48 * 12
            Case 4  'mm
                returntoInch = x / 304.8 * 12
        End Select
    End Function
    Private Sub tileoffsetxdist_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tileoffsetxdist.KeyDown
        ' Values are committed only on Enter or via Leave.
        If e.KeyValue = Keys.Enter Then
            ' The last committed unit, put back into the combo box if the typed offset is refused.
            Dim committedUnit As Integer = tilelayout_xoffsetunit
            ' Only the branch for the active mode runs. If neither mode flag is set, nothing is
            ' committed, though the event below still fires.
            If feetchecbox Then
                ' 2 is the 2 ft tile width. Text that is not numeric, an empty field included, is
                ' refused before the conversion, with the same message as an offset too large.
                If Not IsNumeric(tileoffsetxdist.Text) OrElse returntofeetindex(tileoffsetxdist.Text, tileoffsetxunit.SelectedIndex) >= 2 Then
                    MsgBox(" Offset should be less than a Tile width", MsgBoxStyle.Information)
                    ' The text is reset to 0, but the shared distance keeps its last committed
                    ' value.
                    tileoffsetxdist.Text = 0
                    tileoffsetxunit.SelectedIndex = committedUnit
                Else
                    tilelayout_xoffsetdist = tileoffsetxdist.Text
                    tilelayout_xoffsetunit = tileoffsetxunit.SelectedIndex
                End If
            End If
            ' In mm mode the limit is 1.9685 ft rather than 2. For example, 590 mm ≈ 1.9357 ft is
            ' accepted, while 610 mm ≈ 2.0013 ft is refused.
            If mmchecbox Then
                If Not IsNumeric(tileoffsetxdist.Text) OrElse returntofeetindex(tileoffsetxdist.Text, tileoffsetxunit.SelectedIndex) >= 1.9685 Then
                    MsgBox(" Offset should be less than a Tile width", MsgBoxStyle.Information)
                    tileoffsetxdist.Text = 0
                    tileoffsetxunit.SelectedIndex = committedUnit
                Else
                    tilelayout_xoffsetdist = tileoffsetxdist.Text
                    tilelayout_xoffsetunit = tileoffsetxunit.SelectedIndex
                End If
            End If
            ' Reached after both accepted and refused input.
            If flag = True Then
                RaiseEvent Keyhaspressed()
            End If
        End If
    End Sub

    Private Sub tileoffsetzdist_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tileoffsetzdist.TextChanged

    End Sub
    ''' <summary>
    ''' Same validation and commit as the X box, applied to the Z offset and its unit.
    ''' </summary>
    Private Sub tileoffsetzdist_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tileoffsetzdist.KeyDown
        If e.KeyValue = Keys.Enter Then
            Dim committedUnit As Integer = tilelayout_zoffsetunit
            If feetchecbox Then
                If Not IsNumeric(tileoffsetzdist.Text) OrElse returntofeetindex(tileoffsetzdist.Text, tileoffsetzunit.SelectedIndex) >= 2 Then
                    MsgBox(" Offset should be less than a Tile width", MsgBoxStyle.Information)
                    tileoffsetzdist.Text = 0
                    tileoffsetzunit.SelectedIndex = committedUnit
                Else
                    tilelayout_zoffsetdist = tileoffsetzdist.Text
                    tilelayout_zoffsetunit = tileoffsetzunit.SelectedIndex
                End If
            End If
            If mmchecbox Then
                If Not IsNumeric(tileoffsetzdist.Text) OrElse returntofeetindex(tileoffsetzdist.Text, tileoffsetzunit.SelectedIndex) >= 1.9685 Then
                    MsgBox(" Offset should be less than a Tile width", MsgBoxStyle.Information)
                    tileoffsetzdist.Text = 0
                    tileoffsetzunit.SelectedIndex = committedUnit
                Else
                    tilelayout_zoffsetdist = tileoffsetzdist.Text
                    tilelayout_zoffsetunit = tileoffsetzunit.SelectedIndex
                End If
            End If
            If flag = True Then
                RaiseEvent Keyhaspressed()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts a value in feet into unit id, the inverse of returntofeetindex. Inches are rounded
    ''' to 2 places before the final 4-place rounding. For example, 0.4921 ft gives 5.9052 and then
    ''' 5.91 in, and 0.5 ft gives 152.4 mm. Ids outside 0 to 4 return the feet value rounded.
    ''' </summary>
    Function returnUsingUnit(ByVal val As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0  'feet
                val = 1 * val
                val = Math.Round(val, 4)
            Case 1  'inch
                val = 12 * val
                val = Math.Round(val, 2)
            Case 2  'meter
                val = 0.3048 * val
            Case 3  'cms
                val = 30.48 * val
            Case 4  'mm
                val = 304.8 * val
        End Select
        Return Math.Round(val, 4)
    End Function
    ''' <summary>
    ''' Converts a value in unit id to feet. Ids outside 0 to 4 fall through the Select and return
    ''' 0. Callers pass text, which is converted to Double on the call. The KeyDown and Leave
    ''' handlers test IsNumeric first, so OrElse keeps non-numeric text from reaching it.
    ''' </summary>
    Function returntofeetindex(ByVal val As Double, ByVal id As Integer) As Double
        Select Case id
            Case 0  'feet
                Return val
            Case 1  'inch
                Return val / 12
            Case 2  'meter
                Return val / 0.3048
            Case 3  'cm
                Return val / 30.48
            Case 4  'mm
                Return val / 304.8
        End Select
    End Function

    Private Sub tileoffsetxunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tileoffsetxunit.SelectedIndexChanged
        ' Converts the committed offset from its committed unit, not the current text, so
        ' uncommitted typing is discarded. Example: 6 in switched to mm becomes 0.5 ft and then
        ' 152.4. Distance and unit are then committed together so the pair stays consistent.
        tileoffsetxdist.Text = returnUsingUnit(returntofeetindex(tilelayout_xoffsetdist, tilelayout_xoffsetunit), tileoffsetxunit.SelectedIndex)
        tilelayout_xoffsetdist = tileoffsetxdist.Text
        tilelayout_xoffsetunit = tileoffsetxunit.SelectedIndex
    End Sub
    Private Sub tileoffsetzunit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tileoffsetzunit.SelectedIndexChanged
        ' Z counterpart of the X unit change.
        tileoffsetzdist.Text = returnUsingUnit(returntofeetindex(tilelayout_zoffsetdist, tilelayout_zoffsetunit), tileoffsetzunit.SelectedIndex)
        tilelayout_zoffsetdist = tileoffsetzdist.Text
        tilelayout_zoffsetunit = tileoffsetzunit.SelectedIndex
    End Sub

    Private Sub tileoffsetxdist_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tileoffsetxdist.Leave
        ' Differences below 0.00001 ft count as unchanged. Otherwise, or when the text is not
        ' numeric, the field is validated as if Enter had been pressed.
        If Not IsNumeric(tileoffsetxdist.Text) OrElse (Math.Abs(returntofeetindex(tileoffsetxdist.Text, tileoffsetxunit.SelectedIndex) - templen)) >= 0.00001 Then
            ' A synthetic Enter reuses the KeyDown validation, which may also show the message box
            ' and raise Keyhaspressed.
            Dim args As KeyEventArgs = New KeyEventArgs(Keys.Enter)
            tileoffsetxdist_KeyDown(sender, args)
        End If
    End Sub

    ''' <summary>
    ''' Z counterpart of the X Leave check, compared against the loaded Z offset.
    ''' </summary>
    Private Sub tileoffsetzdist_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tileoffsetzdist.Leave
        If Not IsNumeric(tileoffsetzdist.Text) OrElse (Math.Abs(returntofeetindex(tileoffsetzdist.Text, tileoffsetzunit.SelectedIndex) - tempwid)) >= 0.00001 Then
            Dim args As KeyEventArgs = New KeyEventArgs(Keys.Enter)
            tileoffsetzdist_KeyDown(sender, args)
        End If
    End Sub

    ''' <summary>
    ''' The feet box alone decides the mode: if it is unchecked, mm mode is chosen, so exactly one
    ''' mode flag ends up True.
    ''' </summary>
    Private Sub tilelayoutapply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tilelayoutapply.Click
        If Me.feetcheckbox.Checked = True Then
            feetchecbox = True
            mmchecbox = False
        Else
            feetchecbox = False
            mmchecbox = True
        End If

        If Me.snapstatus.Checked = True Then
            snapcheck = True
        Else
            snapcheck = False
        End If
        If flag = True Then
            RaiseEvent Keyhaspressed()
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without restoring anything. Offsets committed by Enter, Leave or a unit change, and
    ''' mode flags set by the check box handlers, stay in the shared variables.
    ''' </summary>
    Private Sub tilelayoutcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tilelayoutcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The shared snapcheck is written only by Apply. This handler only updates the caption and
    ''' notifies subscribers.
    ''' </summary>
    Private Sub snapstatus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles snapstatus.CheckedChanged
        If snapstatus.Checked = False Then
            snapstatus.Text = "Snap to Grid: Off"
        Else
            snapstatus.Text = "Snap to Grid: On"
        End If
        If flag = True Then
            RaiseEvent Keyhaspressed()
        End If
        ' Returns focus to the form after the box is toggled.
        Focus()
    End Sub
    ''' <summary>
    ''' Runs on every change of the box, including unchecking, and always selects feet mode. The mm
    ''' handler does the reverse, so the shared flags follow whichever handler ran last.
    ''' </summary>
    Private Sub feetcheckbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles feetcheckbox.CheckedChanged
        feetchecbox = True
        mmchecbox = False
        If flag = True Then
            RaiseEvent Keyhaspressed()

        End If
    End Sub

    ''' <summary>
    ''' Mirror of the feet handler: any change of this box selects mm mode.
    ''' </summary>
    Private Sub mmcheckbox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mmcheckbox.CheckedChanged
        feetchecbox = False
        mmchecbox = True
        If flag = True Then
            RaiseEvent Keyhaspressed()
        End If
    End Sub


End Class
