' A dialog for editing an adjacent room's temperature and a wall resistance, each shown in a unit
' the user picks. On load it rescales the form and its controls, fixes the size, then fills the
' fields from shared values. When a unit list changes, the stored value is converted to Kelvin or
' SI using the old unit, then to the new unit. The shared value and unit index are both
' overwritten, so the next change starts from the unit now shown.
Imports System.Windows.Forms

Public Class AdjacentRoomsForm
    Private Sub aaplyBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles aaplyBttn.Click
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub cancelBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelBttn.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Unit index 0–3 means F, K, C, Ra. Example: 68 with index 0 gives 0.5556 × 36 + 273.15 =
    ''' 293.15 K. Any other index returns temp unchanged.
    ''' </summary>
    Public Function returntokelvinAbsolute(ByVal temp As Double, ByVal tu As Integer) As Double
        Select Case tu
            Case 0 ' F
                temp = 0.5555555555555556 * (temp - 32) + 273.15
                Exit Select
            Case 1 ' K
                temp = temp
                Exit Select
            Case 2 'C
                temp = temp + 273.15
                Exit Select
            Case 3 ' Ra
                temp = 0.5555555555555556 * (temp)
                Exit Select

        End Select
        Return temp
    End Function
    ''' <summary>
    ''' Inverse of returntokelvinAbsolute, rounded to 3 decimals. Example: 293.15 with index 2 gives
    ''' 20. No case matches an index outside 0–3.
    ''' </summary>
    Public Function returntempusingUnitAbsolute(ByVal temp As Double, ByVal id As Integer)
        Select Case id
            Case 0 ' F
                Return Math.Round(32 + 1.8 * (temp - 273.15), 3)

            Case 1  'K
                Return Math.Round(temp, 3)

            Case 2  ' c
                Return Math.Round(temp - 273.15, 3)

            Case 3  'ra
                Return Math.Round(1.8 * temp, 3)
        End Select



    End Function
    Public Function returntoWSI(ByVal res As Double, ByVal id As Integer)
        Select Case id
            Case 0  ' ft2-h-F/btu 
                res = res * 0.17614937466971994
            Case 1 ' m2-k-W
                res = res * 1
        End Select
        Return res
    End Function
    ''' <summary>
    ''' The factor 5.677 roughly undoes returntoWSI's 0.176149…, so converting 1 to SI and back to
    ''' index 0 gives about 1.
    ''' </summary>
    Public Function returntoWSIusningunit(ByVal res As Double, ByVal id As Integer)
        Select Case id
            Case 0  ' ft2-h-F/btu 
                res = res * 5.677

            Case 1 ' m2-k-W
                res = res * 1
        End Select
        Return res
    End Function
    Private Sub Form18_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Example: a 400×300 form with vert_ratio 1.5 becomes 600×450, and horz_ratio becomes 1.5.
        Dim aspectRatio As Double = Me.Width / Me.Height


        Me.Height = Me.Height * vert_ratio
        Dim current_width = Me.Width
        Me.Width = Me.Height * aspectRatio

        horz_ratio = Me.Width / current_width

        Dim sz1 As Size
        sz1.Width = Me.Size.Width
        sz1.Height = Me.Size.Height

        ' Setting the minimum and maximum to the same size stops the user from resizing.
        Me.MinimumSize = sz1
        Me.MaximumSize = sz1

        Dim ctl As Control
        For Each ctl In Me.Controls
            Dim new_font As Font
            new_font = ctl.Font
            ctl.Scale(horz_ratio, vert_ratio)
        Next

        Dim old_font_size As Double = Me.Font.SizeInPoints

        ' Font ratios are the real font ratio divided by screen ratio
        old_font_size = old_font_size * horz_ratio
        ' Apply the new font.
        Me.Font = New Font(Me.Font.FontFamily, old_font_size)

        addRoomTemp.Text = AdroomTemp
        addRoomUnit.SelectedIndex = AdroomTempUnit
        wallRes.Text = RoomTempModule.WallRes
        wallResUnit.SelectedIndex = RoomTempModule.wallResUnit

    End Sub

    Private Sub addRoomUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addRoomUnit.SelectedIndexChanged
        ' The conversion must read AdroomTempUnit before the next line replaces it.
        AdroomTemp = returntempusingUnitAbsolute(returntokelvinAbsolute(AdroomTemp, AdroomTempUnit), addRoomUnit.SelectedIndex)
        AdroomTempUnit = addRoomUnit.SelectedIndex
        addRoomTemp.Text = AdroomTemp

    End Sub

    Private Sub wallResUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wallResUnit.SelectedIndexChanged
        ' The conversion uses the old wallResUnit, so it must run before the update.
        RoomTempModule.WallRes = returntoWSIusningunit(returntoWSI(RoomTempModule.WallRes, RoomTempModule.wallResUnit), wallResUnit.SelectedIndex)
        RoomTempModule.wallResUnit = wallResUnit.SelectedIndex
        wallRes.Text = Math.Round(RoomTempModule.WallRes, 3)

    End Sub

End Class
