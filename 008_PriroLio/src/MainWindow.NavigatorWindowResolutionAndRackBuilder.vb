' Keeps the main window's controls in step with the user: name boxes drop punctuation keys, short
' combo lists map onto longer ones, and the navigator menu pair toggles. It sizes the window and
' the design surfaces from an exact match on screen resolution. It also turns a CRAC object into a
' user-defined one with default values, and opens the rack builder and parametric forms. The field
' Defaultfrm is shared with the rack builder click, DefaultfrmForPara with the parametric click,
' and ResolutionFlag with the parameterless SetWindowResolution. The parameterless
' SetWindowResolution only chooses offsets and then calls the four-argument overload, which does
' the actual sizing.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports Welvoro.CoolSim
Imports PriroLio.VB2Cpp
Imports PriroLio.GraphicObjects
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports Welvoro.FileProcessing.Rsf
Imports System.Math

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the rack builder form for the current rack, either found among the open forms or newly
    ''' created; every click on btnRackBuilder overwrites it.
    ''' </summary>
    Dim Defaultfrm As Form
    ''' <summary>
    ''' Holds the parametric simulation form, either found by the name "ParametricSimForm" or newly
    ''' created by MenuItem35_Click.
    ''' </summary>
    Dim DefaultfrmForPara As Form
    ''' <summary>
    ''' Starts at 0 and becomes 1 the first time one of the low-resolution branches runs, so the
    ''' advisory message box is shown at most once during the life of this form.
    ''' </summary>
    Dim ResolutionFlag As Integer

    Friend WithEvents cmbBlocklocNonRaised As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBaffleLocForNonRaised As System.Windows.Forms.ComboBox
    Friend WithEvents menuNavigatorOff As System.Windows.Forms.MenuItem
    Friend WithEvents cmbNonRaiseCracFlowType As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox

    Private Sub editroomName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editroomName.KeyPress
        ' And binds tighter than Or, so each And pair is one range of printable ASCII punctuation:
        ' "!" to "/", ":" to "@", "[" to "`" and "{" to "~". Space is caught as well. Marking the
        ' key Handled drops it, so "-" is rejected, while "A", "7" and Backspace fall outside
        ' every range and are typed normally.
        If e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "@" Or _
        e.KeyChar >= "[" And e.KeyChar <= "`" Or e.KeyChar >= "{" And e.KeyChar <= "~" Or e.KeyChar = " " Then
            e.Handled = True
        End If
        ' "_" lies inside the "[" to "`" range, so the test above has already blocked it; this has
        ' to come after that test to let the underscore through again.
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same key filter as editroomName_KeyPress: punctuation and space are dropped and
    ''' the underscore is re-allowed afterwards.
    ''' </summary>
    Private Sub editSupName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editSupName.KeyPress
        If e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "@" Or _
        e.KeyChar >= "[" And e.KeyChar <= "`" Or e.KeyChar >= "{" And e.KeyChar <= "~" Or e.KeyChar = " " Then
            e.Handled = True
        End If
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same key filter as the room name box, so tile names can contain letters, digits
    ''' and underscores but no other ASCII punctuation.
    ''' </summary>
    Private Sub editTileName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editTileName.KeyPress
        If e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "@" Or _
        e.KeyChar >= "[" And e.KeyChar <= "`" Or e.KeyChar >= "{" And e.KeyChar <= "~" Or e.KeyChar = " " Then
            e.Handled = True
        End If
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the same key filter as the room name box; the underscore exception must still follow
    ''' the range test.
    ''' </summary>
    Private Sub editgrilName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles editgrilName.KeyPress
        If e.KeyChar >= "!" And e.KeyChar <= "/" Or e.KeyChar >= ":" And e.KeyChar <= "@" Or _
        e.KeyChar >= "[" And e.KeyChar <= "`" Or e.KeyChar >= "{" And e.KeyChar <= "~" Or e.KeyChar = " " Then
            e.Handled = True
        End If
        If e.KeyChar = "_" Then
            e.Handled = False
        End If
    End Sub

    Private Sub editblockGeometry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editblockGeometry.Click

    End Sub

    ''' <summary>
    ''' Translates the short non-raised list into positions of the longer editblocklocnew2 list:
    ''' 0→0, 1→2, 2→5, 3→6, 4→7. Nothing happens while no object is selected. An index of -1, or any
    ''' value above 4, matches no case and leaves editblocklocnew2 as it was.
    ''' </summary>
    Private Sub cmbBlocklocNonRaised_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBlocklocNonRaised.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        Select Case cmbBlocklocNonRaised.SelectedIndex
            Case 0
                editblocklocnew2.SelectedIndex = 0
            Case 1
                editblocklocnew2.SelectedIndex = 2
            Case 2
                editblocklocnew2.SelectedIndex = 5
            Case 3
                editblocklocnew2.SelectedIndex = 6
            Case 4
                editblocklocnew2.SelectedIndex = 7
        End Select
    End Sub
    ''' <summary>
    ''' Maps the two-entry list onto editbaffleLocation: 0→0 and 1→2. Unlike the block location
    ''' handler, this one does not check for a selected object first.
    ''' </summary>
    Private Sub cmbBaffleLocForNonRaised_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBaffleLocForNonRaised.SelectedIndexChanged
        Select Case cmbBaffleLocForNonRaised.SelectedIndex
            Case 0
                editbaffleLocation.SelectedIndex = 0
            Case 1
                editbaffleLocation.SelectedIndex = 2
        End Select
    End Sub

    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click

    End Sub

    ''' <summary>
    ''' The two menu items work as a radio pair, checking one and clearing the other; a click
    ''' changes nothing while plot_mode is set.
    ''' </summary>
    Private Sub menuNavigatorOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuNavigatorOn.Click
        If Not plot_mode Then
            menuNavigatorOn.Checked = True
            menuNavigatorOff.Checked = False

        End If
    End Sub

    Private Sub menuNavigatorOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuNavigatorOff.Click
        If Not plot_mode Then

            menuNavigatorOn.Checked = False
            menuNavigatorOff.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' Copies a minimize or restore of the main window onto every open form named "CoolSimNavForm".
    ''' A maximized main window leaves the navigator's state untouched.
    ''' </summary>
    Private Sub MainWindow_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Dim frm As Form
        For Each frm In Application.OpenForms
            If frm.Name = "CoolSimNavForm" Then
                If Me.WindowState = FormWindowState.Minimized Then
                    frm.WindowState = FormWindowState.Minimized
                End If
                If Me.WindowState = FormWindowState.Normal Then
                    frm.WindowState = FormWindowState.Normal
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sizes the form and DesignSurface1 from the screen resolution minus the given offsets. For
    ''' 1024x768 with (0,20,60,80), the form becomes 1024x748 and the surface becomes 964 -
    ''' editPanel.Width wide and 688 - editPanel.Top high. GroupBox24 is then set to the surface's
    ''' height with its Left 16 less than the surface width, and Panel14 gets the surface's width
    ''' with its Top 16 above the surface's bottom edge.
    ''' </summary>
    Private Sub SetWindowResolution(ByVal woffset As Integer, ByVal hoffset As Integer, ByVal wsurfoffset As Integer, ByVal hsurfoffset As Integer)
        Dim current() As Integer
        Dim wres As Integer
        Dim hres As Integer
        ' Element 0 of the returned array is used as the width and element 1 as the height.
        current = ReturnScreenResolution()
        wres = current(0)
        hres = current(1)
        Me.Width = wres - woffset
        Me.Height = hres - hoffset
        DesignSurface1.Width = wres - editPanel.Width - wsurfoffset
        DesignSurface1.Height = hres - (editPanel.Top + hsurfoffset)
        GroupBox24.Visible = True
        GroupBox24.Left = DesignSurface1.Width - 16
        GroupBox24.Height = DesignSurface1.Height
        Panel14.Top = DesignSurface1.Top + DesignSurface1.Height - 16
        Panel14.Width = DesignSurface1.Width
    End Sub

    ''' <summary>
    ''' Chooses the offsets by exact width and height match and passes them to the four-argument
    ''' overload. A resolution not in this list keeps its current sizes; only the position at the
    ''' end is applied.
    ''' </summary>
    Private Sub SetWindowResolution()
        Dim surface_height = DesignSurface1.Height
        Dim surface_width = DesignSurface1.Width
        Dim workingpanelheight As Integer

        Dim current() As Integer
        Dim wres As Integer
        Dim hres As Integer
        current = ReturnScreenResolution()
        wres = current(0)
        hres = current(1)
        Dim bounds As Screen = Screen.PrimaryScreen
        workingpanelheight = bounds.WorkingArea.Height
        'Added case for 800*600 resolution case
        If wres = 800 And hres = 600 Then
            ' For 800x600 the message box appears only while ResolutionFlag is still 0. The layout
            ' is applied on every call.
            If ResolutionFlag = 0 Then MsgBox("For an optimal view, please change the display resolution to one of the following: " & vbCrLf & " 1=> 1152*864" & vbCrLf & " 2=> 1280*960" & vbCrLf & " 3=> 1280*1024", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Coolsim")
            SetWindowResolution(0, 25, 80, 80)
            ResolutionFlag = 1
        End If
        ' Each test is independent, but the width and height pairs are all distinct, so at most
        ' one branch runs per call.
        If wres = 1024 And hres = 768 Then SetWindowResolution(0, 20, 60, 80)
        If wres = 1152 And hres = 864 Then SetWindowResolution(0, 25, 80, 80)
        ' 1280x600 puts the width offset on the form and none on its height, the reverse of the
        ' 800x600 case.
        If wres = 1280 And hres = 600 Then
            If ResolutionFlag = 0 Then MsgBox("For an optimal view, please change the display resolution to one of the following: " & vbCrLf & " 1=> 1152*864" & vbCrLf & " 2=> 1280*960" & vbCrLf & " 3=> 1280*1024", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Coolsim")
            SetWindowResolution(25, 0, 80, 50)
            ResolutionFlag = 1
        End If
        If wres = 1280 And hres = 720 Then
            If ResolutionFlag = 0 Then MsgBox("For an optimal view, please change the display resolution to one of the following: " & vbCrLf & " 1=> 1152*864" & vbCrLf & " 2=> 1280*960" & vbCrLf & " 3=> 1280*1024", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Coolsim")
            SetWindowResolution(40, 0, 90, 50)
            ResolutionFlag = 1
        End If
        If wres = 1280 And hres = 768 Then
            If ResolutionFlag = 0 Then MsgBox("For an optimal view, please change the display resolution to one of the following: " & vbCrLf & " 1=> 1152*864" & vbCrLf & " 2=> 1280*960" & vbCrLf & " 3=> 1280*1024", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Coolsim")
            SetWindowResolution(0, 30, 80, 80)
            ResolutionFlag = 1
        End If
        If wres = 1280 And hres = 960 Then SetWindowResolution(0, 25, 80, 80)
        If wres = 1440 And hres = 900 Then SetWindowResolution(0, 25, 80, 80)
        If wres = 1280 And hres = 1024 Then SetWindowResolution(0, 25, 80, 80)
        If wres = 1280 And hres = 800 Then SetWindowResolution(0, 10, 80, 70)
        If wres = 2560 And hres = 1600 Then SetWindowResolution(0, 10, 80, 70)
        If wres = 1600 And hres = 1200 Then SetWindowResolution(0, 10, 80, 70)
        ' The form is pinned to the top edge, 2 pixels from the left, whether or not a resolution
        ' matched.
        Me.Top = 0
        Me.Left = 2

    End Sub
    ''' <summary>
    ''' Lays out the cool view, which is matched by resolution like SetWindowResolution but sizes
    ''' DesignSurface2 instead. It does not resize the form, and it hides GroupBox21, GroupBox23 and
    ''' GroupBox24. LegendPlot is given the surface's width, with its Top a fixed amount above the
    ''' surface bottom. At 1280x600, for example, the surface height is 550 - editPanel.Top and the
    ''' legend Top is 130 less than the surface bottom. An unmatched resolution only moves the form
    ''' to (2,0).
    ''' </summary>
    Private Sub SetWindowResolutionForCoolView()
        Dim surface_height = DesignSurface1.Height
        Dim surface_width = DesignSurface1.Width
        Dim workingpanelheight As Integer
        Dim current() As Integer
        Dim wres As Integer
        Dim hres As Integer
        current = ReturnScreenResolution()
        wres = current(0)
        hres = current(1)
        Dim bounds As Screen = Screen.PrimaryScreen
        workingpanelheight = bounds.WorkingArea.Height
        'Case for 800*600 resolution
        If wres = 800 And hres = 600 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 80)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 82
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1024 And hres = 768 Then
            DesignSurface2.Width = wres - editPanel.Width - 60
            DesignSurface2.Height = hres - (editPanel.Top + 80)
            ' Refresh is called only in the 1024x768, 1152x864 and 1280x600 branches; the other
            ' branches rely on the normal repaint after a resize.
            DesignSurface2.Refresh()
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 92
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1152 And hres = 864 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 80)
            DesignSurface2.Refresh()
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 97
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1280 And hres = 600 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 50)
            DesignSurface2.Refresh()
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 130
            LegendPlot.Width = DesignSurface2.Width

        End If
        If wres = 1280 And hres = 720 Then
            DesignSurface2.Width = wres - editPanel.Width - 90
            DesignSurface2.Height = hres - (editPanel.Top + 50)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 100
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1280 And hres = 768 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 80)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 82
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1280 And hres = 960 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 80)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 82
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1440 And hres = 900 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 80)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 82
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1280 And hres = 1024 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 80)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 82
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1280 And hres = 800 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 70)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 82
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 2560 And hres = 1600 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 70)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 82
            LegendPlot.Width = DesignSurface2.Width
        End If
        If wres = 1600 And hres = 1200 Then
            DesignSurface2.Width = wres - editPanel.Width - 80
            DesignSurface2.Height = hres - (editPanel.Top + 70)
            GroupBox21.Visible = False
            GroupBox23.Visible = False
            GroupBox24.Visible = False
            LegendPlot.Top = DesignSurface2.Top + DesignSurface2.Height - 82
            LegendPlot.Width = DesignSurface2.Width
        End If

        Me.Top = 0
        Me.Left = 2
    End Sub

    ''' <summary>
    ''' Each click opens a new modeless AdvPostProForm; there is no lookup for one that is already
    ''' open.
    ''' </summary>
    Private Sub MenuItem34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem34.Click
        Dim frm As New AdvPostProForm
        frm.Show()
    End Sub

    ''' <summary>
    ''' Does nothing without a selected object. Index 0 sets FlowType to 1, selects entry 1 of
    ''' CracFLowType, calls that combo's handler directly and then updating_obj. Index 1 turns the
    ''' current crackObject(Crac_id) into a user-defined unit with default dimensions.
    ''' </summary>
    Private Sub cmbNonRaiseCracFlowType_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbNonRaiseCracFlowType.SelectedIndexChanged
        If DesignSurface1.SelectedObject Is Nothing Then Exit Sub
        If cmbNonRaiseCracFlowType.SelectedIndex = 0 Then
            crackObject(Crac_id).FlowType = 1
            CracFLowType.SelectedIndex = 1
            CracFLowType_SelectedIndexChanged(sender, e)
            updating_obj()
        End If
        If cmbNonRaiseCracFlowType.SelectedIndex = 1 Then
            ' Saves the scratch state before any control or object field below is changed.
            SaveTheScratch()
            cracManf.SelectedItem = "User Defined"

            editfrontflow.Enabled = False
            editfrontflowdir.Enabled = False

            ' The selection is cleared while the defaults are typed in. Handlers that return early
            ' when SelectedObject is Nothing, like the ones in this file, then do not act on each
            ' change one at a time.
            Dim xy As GraphicObject = DesignSurface1.SelectedObject
            DesignSurface1.SelectedObject = Nothing

            ' Defaults are unit index 0 for length, height, width and airflow, with values 2, 6, 4
            ' and 3200. The CCspec index is 3, and the temperature uses unit index 2 with value
            ' 15.556. Numbers assigned to Text are converted to strings because Option Strict is
            ' off.
            editCracklenUnit.SelectedIndex = 0
            editCrackLenInput.Text = 2
            editCrackHghUnit.SelectedIndex = 0
            editCrackHghInput.Text = 6
            editCrackWidUnit.SelectedIndex = 0
            editCrackWidInput.Text = 4
            editCrackairflowUnit.SelectedIndex = 0
            editCrackairflowInput.Text = 3200
            editCrackCCspec.SelectedIndex = 3
            editthermotempUnit.SelectedIndex = 2
            editthermotemp.Text = 15.556

            editfrontflow.Enabled = True
            editfrontflowdir.Enabled = True
            editfrontflowdir.SelectedItem = "+X"
            ' These fields are written straight onto the object at Crac_id, so they do not depend
            ' on the control handlers that the cleared selection held back.
            crackObject(Crac_id).Frontflowdir = "+X"
            crackObject(Crac_id).cracLibType = "User Defined"
            crackObject(Crac_id).cracLib = "New"
            crackObject(Crac_id).FlowType = 2

            ' The selection is restored before updateBttn_Click runs, so the update sees the
            ' selected object again.
            DesignSurface1.SelectedObject = xy

            ' cracManf is hidden and cmbCracManfForTF is shown in its place; cracType is fixed at
            ' "New" and cannot be edited.
            cracManf.Enabled = False
            cracManf.Visible = False
            cmbCrackManfForFF.Visible = False
            cmbCracManfForTF.Visible = True

            cracType.SelectedItem = "New"
            cracType.Enabled = False

            editcrackRemoveExt.Enabled = False
            updateBttn_Click(sender, e)

            ' A Ductflag of 1 takes the disabled geometry path; any other value, 0 included,
            ' enables it.
            If crackObject(Crac_id).Ductflag = 1 Then
                DesableCracGeoForDuct()
            Else
                EnableCracGeoForDuct()
            End If


        End If
    End Sub

    Private Sub LegendPlot_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles LegendPlot.MouseHover

    End Sub

    ''' <summary>
    ''' Only one rack builder form can be open per rack, matched by the form Name against the rack's
    ''' name. If no open form has that name, the lookup returns Nothing and a new form is built.
    ''' Width, length and height are each converted through returntofeetindex with their own unit
    ''' fields. Any exception, for example from an invalid Rack_id, ends the handler without a
    ''' message.
    ''' </summary>
    Private Sub btnRackBuilder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRackBuilder.Click


        Try
            Defaultfrm = Application.OpenForms.Item(rackObject(Rack_id).name)
            If Not Defaultfrm Is Nothing Then
                Defaultfrm.WindowState = FormWindowState.Normal
                Defaultfrm.BringToFront()
            Else
                Dim rackfrm As New RackBuilderForm

                ' The form's Name must equal the rack name so that the OpenForms lookup on the
                ' next click finds it.
                rackfrm.Name = rackObject(Rack_id).name

                Defaultfrm = rackfrm
                Dim rackbuilderobj As New RackBuilderVO
                rackbuilderobj.NoOfRacks = rackObject(Rack_id).num
                rackbuilderobj.RackUnitName = rackObject(Rack_id).name
                rackbuilderobj.RackWidth = returntofeetindex(rackObject(Rack_id).width, rackObject(Rack_id).wunit)
                rackbuilderobj.RackLength = returntofeetindex(rackObject(Rack_id).length, rackObject(Rack_id).lunit)
                rackbuilderobj.RackHeight = returntofeetindex(rackObject(Rack_id).height, rackObject(Rack_id).hunit)
                rackfrm.ObjRackBuilder = rackbuilderobj
                rackfrm.ArrAllRackInfo = Me.ArrAllRackInfo
                ' RackBuilderFlag is set to 1 before the modal dialog opens, so it stays 1 even if
                ' the dialog is closed without changes.
                rackObject(Rack_id).RackBuilderFlag = 1
                rackfrm.frm = Me
                rackfrm.ShowDialog()

            End If

        Catch ex As Exception
            Exit Sub

        End Try
    End Sub

    Private Sub chkRackBuilder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Gathers the names of cracks in indices 0 to crack_count - 1 that have a non-empty name and a
    ''' flag of True. With a crack_count of 0 the list stays empty. The list is built even when an
    ''' existing parametric form is only brought to the front, in which case it is not used.
    ''' </summary>
    Private Sub MenuItem35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        Dim j As Integer
        Dim ArrAllCracks As New ArrayList
        For j = 0 To crack_count - 1
            If crackObject(j).name <> "" Then
                If crackObject(j).flag = True Then
                    ArrAllCracks.Add(crackObject(j).name)
                End If
            End If
        Next
        ' Finding the open form depends on the ParametricSimForm instance having the Name
        ' "ParametricSimForm"; this code does not set that Name.
        DefaultfrmForPara = Application.OpenForms.Item("ParametricSimForm")
        If Not DefaultfrmForPara Is Nothing Then
            DefaultfrmForPara.WindowState = FormWindowState.Normal
            DefaultfrmForPara.BringToFront()
        Else
            Dim frm As New ParametricSimForm
            frm.ArrAllCracks = ArrAllCracks
            frm.SimName = SimName
            frm.ArrAllParaSim = Me.ArrAllParaSim
            ' The form gets the shared ArrAllParaSim list, the simulation name and the current
            ' ParaSimFlag before it is shown modally, with a reference back to this window through
            ' frm.
            frm.ParaSimFlag = ParaSimFlag
            DefaultfrmForPara = frm
            frm.frm = Me
            frm.ShowDialog()
        End If
    End Sub


End Class
