' The form's handlers here do three jobs: accepting a new thermostat temperature for the selected
' cooling unit, reversing the airflow of the selected unit, rack or supplementary cooler, and
' copying the drawing surface into an image file. Both editing handlers first read
' ModeModule.dis_mode1 and dis_mode2. When dis_mode1 is 0 and dis_mode2 is nonzero, the user is
' asked to save under a new name through saveAsMenu_Click before the edit goes on, and both flags
' return to 0 only if fname changed. Cooling-unit edits delete the unit's attached drawing objects
' from DesignSurface1, then call recentCrackUpdate with the unit's position in model units. Image
' capture copies pixels from the surface's device context into a Bitmap with the GDI BitBlt call,
' then saves that bitmap.
Imports System
Imports Microsoft.Win32
Imports PriroLio.GraphicObjects
Imports System.math
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing
Imports Welvoro.CoolSim
Imports Welvoro.Comm.Graphics
Imports System.Runtime.InteropServices


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies a rectangle of pixels from the source device context to the destination one. Every
    ''' caller gets both handles from Graphics.GetHdc and releases them with ReleaseHdc right after
    ''' the copy.
    ''' </summary>
    <DllImport("gdi32.dll")> _
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Int32, ByVal nYDest As Int32, ByVal nWidth As Int32, ByVal nHeight As Int32, ByVal hdcSrc As IntPtr, ByVal nXSrc As Int32, ByVal nYSrc As Int32, ByVal dwRop As Int32) As Boolean
    End Function

#Region " Windows Form Designer generated code "

    Friend WithEvents Panel14 As System.Windows.Forms.Panel
    Friend WithEvents Label207 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Width in pixels of the images taken by imgSave_Click. It is set there as screen width minus
    ''' editPanel width minus 80, and both capture passes use it.
    ''' </summary>
    Dim img_wid As Integer

#End Region

    ''' <summary>
    ''' Acts only on the Enter key and only while an object is selected. Crac_id picks the
    ''' crackObject entry that is edited and redrawn.
    ''' </summary>
    Private Sub editthermotemp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If (e.KeyValue = Windows.Forms.Keys.Enter) Then
            Dim APIOUT As Integer
            Dim x As Double, y As Double
            If Not (Me.DesignSurface1.SelectedObject Is Nothing) Then

                ' Turns the selected object's drawing position into model units by subtracting the
                ' origin and dividing by convertGraphLength. For example, X = 250, Origin_x = 50
                ' and convertGraphLength = 20 give x = 10. This is read before the attached
                ' objects are deleted, so recentCrackUpdate can redraw at the same place.
                x = ((DesignSurface1.SelectedObject.X) - Origin_x) / convertGraphLength
                y = ((DesignSurface1.SelectedObject.Y) - Origin_y) / convertGraphLength
                ' Three paths: dis_mode1 = 0 with dis_mode2 = 0 applies the value and returns;
                ' dis_mode1 = 0 with dis_mode2 nonzero asks to save first; dis_mode1 = 1 applies
                ' the value in the block further down. After the OK save-as branch, dis_mode1 is
                ' still 1 if fname did not change, so the later block runs as well.
                If ModeModule.dis_mode1 = 0 Then
                    If ModeModule.dis_mode2 = 0 Then
                        ' SaveTheScratch runs before the entry is checked. old_value and old_unit
                        ' are kept so the text box and unit list can be put back if the entry is
                        ' rejected.
                        SaveTheScratch()
                        Dim old_value As Double
                        Dim old_unit As Integer
                        old_unit = crackObject(Crac_id).thermoStatUnit
                        old_value = crackObject(Crac_id).thermoStat
                        ' Text that is not a number is rejected before CDbl runs. Only values
                        ' above zero get past this check.
                        If (Not IsNumeric(editthermotemp.Text)) OrElse (CDbl(editthermotemp.Text) <= 0) Then
                            MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                            ' Putting the Double into Text relies on Visual Basic's implicit
                            ' conversion to a string.
                            editthermotemp.Text = old_value
                            editthermotempUnit.SelectedIndex = old_unit
                            Return
                        End If
                        ' Removes the unit's four attached drawing objects so that
                        ' recentCrackUpdate can draw them again. Each is tested for Nothing
                        ' because a unit may not have all of them.
                        If Not (crackObject(Crac_id).statObject Is Nothing) Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                        End If
                        If Not (crackObject(Crac_id).dirObject Is Nothing) Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                        End If
                        If Not (crackObject(Crac_id).recObject Is Nothing) Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                        End If
                        If Not (crackObject(Crac_id).makeText Is Nothing) Then
                            DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                        End If
                        recentCrackUpdate(x, y)
                        Return
                    Else
                        ' MsgBox returns a MsgBoxResult. Its Ok value is 1, the same as
                        ' DialogResult.OK, so the comparison holds.
                        APIOUT = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                        If APIOUT = DialogResult.OK Then
                            SaveTheScratch()
                            Dim old_value As Double
                            Dim old_unit As Integer
                            old_unit = crackObject(Crac_id).thermoStatUnit
                            old_value = crackObject(Crac_id).thermoStat
                            If (Not IsNumeric(editthermotemp.Text)) OrElse (CDbl(editthermotemp.Text) <= 0) Then
                                MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                                editthermotemp.Text = old_value
                                editthermotempUnit.SelectedIndex = old_unit
                                Return
                            End If
                            If Not (crackObject(Crac_id).statObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If Not (crackObject(Crac_id).dirObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If
                            If Not (crackObject(Crac_id).recObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If
                            If Not (crackObject(Crac_id).makeText Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If
                            recentCrackUpdate(x, y)
                            ' The flags are set before saveAsMenu_Click runs. c1 and c2 hold fname
                            ' before and after. If they differ, a file was saved under a new name,
                            ' so both flags go back to 0 and SimName and SimLoc are cleared.
                            ModeModule.dis_mode2 = 2
                            ModeModule.dis_mode1 = 1
                            Dim c1 As String = fname
                            ' The selection is cleared while save-as runs. The room object is
                            ' selected afterwards and editPanel is hidden.
                            Me.DesignSurface1.SelectedObject = Nothing
                            Me.saveAsMenu_Click(sender, e)
                            Me.DesignSurface1.SelectedObject = roomGraphicobject
                            editPanel.Visible = False
                            Dim c2 As String = fname
                            If (c1 <> c2) Then
                                ModeModule.dis_mode2 = 0
                                ModeModule.dis_mode1 = 0
                                SimName = ""
                                SimLoc = ""
                            End If
                        Else
                            ' On Cancel, the room is selected, its tab is shown and dis_mode2
                            ' becomes 1. The handler returns without applying the temperature.
                            Me.DesignSurface1.SelectedObject = roomGraphicobject
                            Me.editCrackTabControl.Visible = False
                            Me.editRoomTabControl.Visible = True
                            editroomupdate()
                            ModeModule.dis_mode2 = 1
                            Return
                        End If
                    End If
                End If
                If ModeModule.dis_mode1 = 1 Then
                    SaveTheScratch()
                    Dim old_value As Double
                    Dim old_unit As Integer
                    old_unit = crackObject(Crac_id).thermoStatUnit
                    old_value = crackObject(Crac_id).thermoStat
                    If (Not IsNumeric(editthermotemp.Text)) OrElse (CDbl(editthermotemp.Text) <= 0) Then
                        MsgBox("The Thermostat Temperature value can not be specified to be less than or equal to 0.", MsgBoxStyle.Information, "CoolSim")
                        editthermotemp.Text = old_value
                        editthermotempUnit.SelectedIndex = old_unit
                        Return
                    End If
                    If Not (crackObject(Crac_id).statObject Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                    End If
                    If Not (crackObject(Crac_id).dirObject Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                    End If
                    If Not (crackObject(Crac_id).recObject Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                    End If
                    If Not (crackObject(Crac_id).makeText Is Nothing) Then
                        DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                    End If
                    recentCrackUpdate(x, y)
                End If
            End If
        End If

    End Sub
#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Copies a fixed 728 by 640 pixel area from the top left of DesignSurface1 and saves it as a
    ''' JPEG at a fixed path. The bitmap is built from g, so it takes the surface's resolution.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim g As Graphics
        g = Me.DesignSurface1.CreateGraphics
        Dim bm As New Bitmap(728, 640, g)
        Dim bmg As Graphics = Graphics.FromImage(bm)
        ' Both handles are released before Save. A Graphics object cannot be drawn through by GDI+
        ' while its HDC is held.
        Dim startHDC As IntPtr = g.GetHdc
        Dim endHDC As IntPtr = bmg.GetHdc
        BitBlt(endHDC, 0, 0, 728, 640, startHDC, 0, 0, 13369376)
        g.ReleaseHdc(startHDC)
        bmg.ReleaseHdc(endHDC)
        bm.Save("c:\Captured.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
        bmg.Dispose()
        g.Dispose()
        bm.Dispose()
        System.Windows.Forms.MessageBox.Show("Finished Saving Image")
    End Sub


    ''' <summary>
    ''' Reverses the airflow of the selected object. A cooling unit has its loc negated and its
    ''' direction strings swapped. A rack or supplementary cooler has its flow combo toggled.
    ''' </summary>
    Private Sub revFlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles revFlow.Click
        Dim myType As Integer
        Dim APIOUT As Integer
        If ModeModule.dis_mode1 = 0 Then
            If (ModeModule.dis_mode2 <> 0) Then
                APIOUT = MsgBox("The model will be modified, do you want to save it as a new model?", MsgBoxStyle.OkCancel, "CoolSim")
                If APIOUT = DialogResult.OK Then
                    ModeModule.dis_mode2 = 2
                    ModeModule.dis_mode1 = 1
                    Dim c1 As String = fname
                    ' The selection is kept in selObj and cleared during save-as. It is restored
                    ' only if fname changed.
                    Dim selObj = Me.DesignSurface1.SelectedObject
                    Me.DesignSurface1.SelectedObject = Nothing
                    ' Unlike the thermostat handler, this one clears SimName and SimLoc before
                    ' saveAsMenu_Click runs.
                    SimName = ""
                    SimLoc = ""
                    Me.saveAsMenu_Click(sender, e)
                    Dim c2 As String = fname
                    If (c1 <> c2) Then
                        Me.DesignSurface1.SelectedObject = selObj
                        ModeModule.dis_mode2 = 0
                        ModeModule.dis_mode1 = 0
                        SimName = ""
                        SimLoc = ""
                    End If
                Else
                    ' On Cancel, every object editing tab is hidden and the room tab is shown.
                    ' dis_mode2 becomes 1, and any dummyblock is removed from the surface and set
                    ' to Nothing.
                    Me.DesignSurface1.SelectedObject = roomGraphicobject
                    Me.editCrackTabControl.Visible = False
                    Me.editblockTabControl.Visible = False
                    Me.editbaffleTabControl.Visible = False
                    Me.editTileTabControl.Visible = False
                    Me.editRackTabControl.Visible = False
                    Me.editCableTabcontrol.Visible = False
                    Me.editRoomTabControl.Visible = True
                    editroomupdate()
                    ModeModule.dis_mode2 = 1
                    If Not (dummyblock Is Nothing) Then
                        DesignSurface1.DeleteObject(dummyblock)
                        dummyblock = Nothing
                    End If
                    Return
                End If
            End If
        End If
        ' Type strings are matched case-sensitively. If the Type is none of the three, myType
        ' stays 0, but Case 0 checks for "CRAC" again, so nothing happens.
        If Not (Me.DesignSurface1.SelectedObject Is Nothing) Then
            If (Me.DesignSurface1.SelectedObject.Type = "CRAC") Then
                myType = 0
            End If
            If (Me.DesignSurface1.SelectedObject.Type = "RACK") Then
                myType = 1
            End If
            If (Me.DesignSurface1.SelectedObject.Type = "supcool") Then
                myType = 2
            End If
            Select Case myType
                Case 0
                    If Me.DesignSurface1.SelectedObject.Type = "CRAC" Then
                        ' updateRetSupDim runs before loc is negated. For example, a loc of 3
                        ' becomes -3, and -3 becomes 3.
                        updateRetSupDim()
                        crackObject(Crac_id).loc = -1 * crackObject(Crac_id).loc
                        ' With a turning vane, FlowDirection's opposite is chosen in
                        ' editVaneCurveFlow. Each match leaves the Select through Exit Select, so
                        ' the Frontflowdir swaps below run only when FlowDirection is none of the
                        ' four lowercase values.
                        If crackObject(Crac_id).turningVane = True Then
                            If (crackObject(Crac_id).FlowDirection = "+x") Then
                                editVaneCurveFlow.SelectedItem = "-x"
                                Exit Select
                            ElseIf (crackObject(Crac_id).FlowDirection = "-x") Then
                                editVaneCurveFlow.SelectedItem = "+x"
                                Exit Select
                            ElseIf (crackObject(Crac_id).FlowDirection = "+z") Then
                                editVaneCurveFlow.SelectedItem = "-z"
                                Exit Select
                            ElseIf (crackObject(Crac_id).FlowDirection = "-z") Then
                                editVaneCurveFlow.SelectedItem = "+z"
                                Exit Select
                            End If


                            ' The FlowType 1 block and the FlowType 0 or 2 block make the same
                            ' swap. A FlowType can't match both, so Frontflowdir flips at most
                            ' once. These strings are uppercase, unlike FlowDirection.
                            If crackObject(Crac_id).FlowType = 1 Then
                                If crackObject(Crac_id).Frontflowdir = "+Z" Then
                                    crackObject(Crac_id).Frontflowdir = "-Z"
                                ElseIf crackObject(Crac_id).Frontflowdir = "-Z" Then
                                    crackObject(Crac_id).Frontflowdir = "+Z"
                                ElseIf crackObject(Crac_id).Frontflowdir = "+X" Then
                                    crackObject(Crac_id).Frontflowdir = "-X"
                                ElseIf crackObject(Crac_id).Frontflowdir = "-X" Then
                                    crackObject(Crac_id).Frontflowdir = "+X"
                                End If
                            End If
                            If crackObject(Crac_id).FlowType = 2 Or crackObject(Crac_id).FlowType = 0 Then
                                If crackObject(Crac_id).Frontflowdir = "+Z" Then
                                    crackObject(Crac_id).Frontflowdir = "-Z"
                                ElseIf crackObject(Crac_id).Frontflowdir = "-Z" Then
                                    crackObject(Crac_id).Frontflowdir = "+Z"
                                ElseIf crackObject(Crac_id).Frontflowdir = "+X" Then
                                    crackObject(Crac_id).Frontflowdir = "-X"
                                ElseIf crackObject(Crac_id).Frontflowdir = "-X" Then
                                    crackObject(Crac_id).Frontflowdir = "+X"
                                End If
                            End If

                        Else
                            ' Without a turning vane, the position is read first. The five
                            ' attached objects, including the arrow, are removed, and Frontflowdir
                            ' is flipped. editCrackUpdate runs only for FlowType 1 or 2, then
                            ' recentCrackUpdate redraws at x, y.
                            Dim x As Double, y As Double
                            x = ((DesignSurface1.SelectedObject.X) - Origin_x) / convertGraphLength
                            y = ((DesignSurface1.SelectedObject.Y) - Origin_y) / convertGraphLength
                            If Not (crackObject(Crac_id).statObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).statObject)
                            End If
                            If Not (crackObject(Crac_id).dirObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).dirObject)
                            End If
                            If Not (crackObject(Crac_id).recObject Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).recObject)
                            End If
                            If Not (crackObject(Crac_id).makeText Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).makeText)
                            End If
                            If Not (crackObject(Crac_id).arrow Is Nothing) Then
                                DesignSurface1.DeleteObject(crackObject(Crac_id).arrow)
                            End If
                            ' A FlowType other than 0, 1 or 2 keeps its Frontflowdir. A value
                            ' outside the four strings is also left unchanged.
                            If (crackObject(Crac_id).FlowType = 1) Or (crackObject(Crac_id).FlowType = 2) Or (crackObject(Crac_id).FlowType = 0) Then
                                If crackObject(Crac_id).Frontflowdir = "+Z" Then
                                    crackObject(Crac_id).Frontflowdir = "-Z"
                                ElseIf crackObject(Crac_id).Frontflowdir = "-Z" Then
                                    crackObject(Crac_id).Frontflowdir = "+Z"
                                ElseIf crackObject(Crac_id).Frontflowdir = "+X" Then
                                    crackObject(Crac_id).Frontflowdir = "-X"
                                ElseIf crackObject(Crac_id).Frontflowdir = "-X" Then
                                    crackObject(Crac_id).Frontflowdir = "+X"
                                End If
                            End If
                            If (crackObject(Crac_id).FlowType = 1) Then
                                editCrackUpdate()
                            End If
                            If (crackObject(Crac_id).FlowType = 2) Then
                                editCrackUpdate()
                            End If
                            recentCrackUpdate(x, y)
                        End If
                    End If
                ' For a rack, index 0 becomes 1 and any other index becomes 0.
                Case 1
                    If (Me.DesignSurface1.SelectedObject.Type = "RACK") Then
                        If editRackAirflow.SelectedIndex = 0 Then
                            editRackAirflow.SelectedIndex = 1
                        Else
                            editRackAirflow.SelectedIndex = 0
                        End If
                    End If

                ' For a supplementary cooler, the direction list toggles the same way.
                ' updateBttn_Click then runs with the new index.
                Case 2
                    If (Me.DesignSurface1.SelectedObject.Type = "supcool") Then
                        If editSupFlowDir.SelectedIndex = 0 Then
                            editSupFlowDir.SelectedIndex = 1
                        Else
                            editSupFlowDir.SelectedIndex = 0
                        End If
                        updateBttn_Click(sender, e)
                    End If
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Saves a picture of the design surface in the user's chosen format. Each mode takes two
    ''' passes, and the second pass writes over the first file.
    ''' </summary>
    Private Sub imgSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles imgSave.Click
        Dim iRes() As Integer
        Dim inx, iny As Integer
        Dim Path1 As String

        Dim sd As New SaveFileDialog
        ' FilterIndex counts from 1 in the order of the filter entries: 1 bmp, 2 jpg, 3 png, 4
        ' tif. Jpeg is the default set below.
        sd.Filter = "Bitmap Image|*.bmp|JPEG Image|*.jpg|PNG Image|*.png|TIFF Image|*.tif"
        sd.DefaultExt = "Images"

        ' In Visual Basic, comparing a string with Nothing treats Nothing as an empty string. An
        ' empty SimName therefore also takes the current-directory branch for InitialDirectory and
        ' Path1.
        If (SimName <> Nothing) Then
            sd.InitialDirectory = SimLoc & "\" & SimName
            Path1 = (SimLoc & "\" & SimName & "\testxr.jpg")
        Else
            sd.InitialDirectory = System.IO.Directory.GetCurrentDirectory
            Path1 = (System.IO.Directory.GetCurrentDirectory & "\testxr.jpg")
        End If
        Dim g As Graphics
        Dim bm
        Dim bmg As Graphics
        Dim startHDC As IntPtr
        Dim endHDC As IntPtr
        Dim format As System.Drawing.Imaging.ImageFormat
        Dim fileName As String
        format = System.Drawing.Imaging.ImageFormat.Jpeg

        Dim name_file As String

        name_file = Me.fname
        If sd.ShowDialog = Windows.Forms.DialogResult.OK Then


            fileName = sd.FileName

            If sd.FilterIndex = 1 Then
                format = System.Drawing.Imaging.ImageFormat.Bmp
            ElseIf sd.FilterIndex = 2 Then
                format = System.Drawing.Imaging.ImageFormat.Jpeg
            ElseIf sd.FilterIndex = 3 Then
                format = System.Drawing.Imaging.ImageFormat.Png
            ElseIf sd.FilterIndex = 4 Then
                format = System.Drawing.Imaging.ImageFormat.Tiff
            End If

        Else
            ' Cancelling the dialog ends the handler before anything is captured.
            Return
        End If

        sd.Dispose()
        ' The closed dialog's area is drawn again before the screen is copied, else the copy
        ' holds the dialog's picture.
        Application.DoEvents()

        ' Element 0 is the screen width and element 1 the height. Both set the capture size.
        iRes = ReturnScreenResolution()
        inx = iRes(0)
        iny = iRes(1)


        Me.BringToFront()


        ' In plot mode, the first pass copies the full screen height. Once the saved file exists,
        ' the handler waits two seconds and deletes Path1. The second pass copies down to the
        ' bottom of LegendPlot and saves over fileName. For example, LegendPlot at Y = 600 with
        ' Height 100 and DesignSurface1 at Y = 40 gives a height of 660.
        If (Me.plot_mode) Then
            ' A SaveImageForm is shown at the main form's location during both passes and closed
            ' after the second save. The main form is refreshed so the surface is drawn before
            ' copying.
            Dim savewindow As New SaveImageForm

            savewindow.Location = MyBase.Location
            savewindow.Show()
            savewindow.Refresh()
            Me.Refresh()


            ' For example, a screen 1280 pixels wide with an editPanel 300 pixels wide gives
            ' img_wid = 900.
            img_wid = inx - editPanel.Width - 80
            g = Me.DesignSurface1.CreateGraphics
            bm = New Bitmap(img_wid, iny, g)
            bmg = Graphics.FromImage(bm)
            startHDC = g.GetHdc
            endHDC = bmg.GetHdc
            BitBlt(endHDC, 0, 0, img_wid, iny, startHDC, 0, 0, 13369376)
            g.ReleaseHdc(startHDC)
            bmg.ReleaseHdc(endHDC)
            bm.save(fileName, format)
            bmg.Dispose()
            g.Dispose()
            bm.Dispose()

            If System.IO.File.Exists(fileName) = True Then
                System.Threading.Thread.Sleep(2000)
                System.IO.File.Delete(Path1)
            End If

            Me.BringToFront()

            g = Me.DesignSurface1.CreateGraphics
            bm = New Bitmap(img_wid, Me.LegendPlot.Location.Y - Me.DesignSurface1.Location.Y + Me.LegendPlot.Height, g)
            bmg = Graphics.FromImage(bm)
            startHDC = g.GetHdc
            endHDC = bmg.GetHdc
            BitBlt(endHDC, 0, 0, img_wid, Me.LegendPlot.Location.Y - Me.DesignSurface1.Location.Y + Me.LegendPlot.Height, startHDC, 0, 0, 13369376)
            g.ReleaseHdc(startHDC)
            bmg.ReleaseHdc(endHDC)
            bm.save(fileName, format)
            bmg.Dispose()
            g.Dispose()
            bm.Dispose()
            savewindow.Close()

        Else
            ' Outside plot mode, PictureBox2 is shown in front while capturing and hidden at the
            ' end.
            PictureBox2.Visible = True
            PictureBox2.BringToFront()

            Dim savewindow As New SaveImageForm

            savewindow.Location = MyBase.Location
            savewindow.Show()
            savewindow.Refresh()
            Me.Refresh()

            Dim g2 As Graphics
            g2 = Me.DesignSurface1.CreateGraphics
            img_wid = inx - editPanel.Width - 80
            ' The DesignSurface1 terms cancel, so the bitmap height equals Label207's Y. The copy
            ' height is instead Panel14's Y minus DesignSurface1's Y plus Label207's height.
            Dim bm2 = New Bitmap(img_wid, Me.DesignSurface1.Location.Y + (Me.Label207.Location.Y - Me.DesignSurface1.Location.Y), g2)
            Dim bmg2 As Graphics = Graphics.FromImage(bm2)
            Dim startHDC2 As IntPtr = g2.GetHdc
            Dim endHDC2 As IntPtr = bmg2.GetHdc
            BitBlt(endHDC2, 0, 0, img_wid, Me.Panel14.Location.Y - Me.DesignSurface1.Location.Y + Me.Label207.Height, startHDC2, 0, 0, 13369376)
            g2.ReleaseHdc(startHDC2)
            bmg2.ReleaseHdc(endHDC2)
            bm2.save(fileName, format)
            bmg2.Dispose()
            g2.Dispose()
            bm2.Dispose()


            If System.IO.File.Exists(fileName) = True Then
                System.Threading.Thread.Sleep(2000)
            End If

            Me.BringToFront()

            g = Me.DesignSurface1.CreateGraphics
            ' The second pass uses Panel14's Y minus DesignSurface1's Y for both the bitmap and
            ' the copy. For example, Panel14 at 700 and DesignSurface1 at 40 give 660 rows,
            ' written over the first file.
            bm = New Bitmap(img_wid, Me.Panel14.Location.Y - Me.DesignSurface1.Location.Y, g)
            bmg = Graphics.FromImage(bm)
            startHDC = g.GetHdc
            endHDC = bmg.GetHdc
            BitBlt(endHDC, 0, 0, img_wid, Me.Panel14.Location.Y - Me.DesignSurface1.Location.Y, startHDC, 0, 0, 13369376)
            g.ReleaseHdc(startHDC)
            bmg.ReleaseHdc(endHDC)
            bm.save(fileName, format)
            bmg.Dispose()
            g.Dispose()
            bm.Dispose()
            savewindow.Close()
            PictureBox2.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' A double-click on cracType runs this empty handler and changes nothing.
    ''' </summary>
    Private Sub cracType_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cracType.MouseDoubleClick

    End Sub

End Class
