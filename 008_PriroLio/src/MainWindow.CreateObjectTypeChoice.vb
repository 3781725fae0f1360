' Shows only the tab control for the object type picked in objTypesCreate and opens it on its
' geometry tab. Indexes 0 to 5 map to room, crack, rack, tiles, blocks and baffle. Each case hides
' the other five controls, so only one is visible at a time. An index outside 0 to 5, such as -1
' when nothing is selected, matches no case and leaves visibility as it was.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents VaneselectionBttn As System.Windows.Forms.CheckBox
    Friend WithEvents vaneCurveFlowLabel As System.Windows.Forms.Label

    ''' <summary>
    ''' Holds the last selected list index at class level, so other members of this partial class
    ''' can read it after the handler returns.
    ''' </summary>
    Dim objId As Integer

    ''' <summary>
    ''' Runs on every selection change; the Select Case below carries all the switching.
    ''' </summary>
    Private Sub objTypesCreate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles objTypesCreate.SelectedIndexChanged
        objId = objTypesCreate.SelectedIndex

        Select Case objId
            Case 0 'Room
                roomTabcontrol.Visible = True
                roomTabcontrol.SelectedTab = roomgeometry
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = False

            Case 1 'Crack
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = True
                cracktabcontrol.SelectedTab = createcrackgeometry
                ' Choosing Crack also resets the vane controls. It shows the selection panel,
                ' hides the curve label and direction input, and clears the check box, so they
                ' start in the same state each time whatever was set before.
                vaneSelectionPanel.Visible = True
                vaneCurveFlowLabel.Visible = False
                curvedDirInput.Visible = False
                VaneselectionBttn.Checked = False
                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = False

            Case 2 'Rack
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = True
                RackTabcontrol.SelectedTab = rackGeometry
                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = False


            Case 3 'Tiles
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = True
                Tilestabcontrol.SelectedTab = createTileGeometry
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = False


            Case 4 'Blocks
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = True
                obstructtabcontrol.SelectedTab = createBlockGeometry
                baffletabcontrol.Visible = False

            Case 5 'Baffle
                roomTabcontrol.Visible = False
                cracktabcontrol.Visible = False
                RackTabcontrol.Visible = False
                Tilestabcontrol.Visible = False
                obstructtabcontrol.Visible = False
                baffletabcontrol.Visible = True
                baffletabcontrol.SelectedTab = baffleGeometry

        End Select

    End Sub


End Class
