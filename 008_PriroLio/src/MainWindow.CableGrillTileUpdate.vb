' Records a cable, grill or tile group placed at a clicked drawing position, then has the matching
' create routine draw it. Each update method fills the record at the current counter slot of its
' array (cable_count, gril_count, tile_count) from form controls or from GrillModule. The click
' point becomes a distance from Origin_x/Origin_y divided by convertGraphLength. That distance
' goes through returntofeetindex with index 0 and is scaled back to get the drawing position, and
' only then is the stored distance replaced by returnUsingUnit for the chosen unit. None of the
' methods advances its counter or grows its array, so the slot must already exist.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When checked, tileUpdate stores a rack name, sensor height and sensor height unit for every
    ''' tile in the new group; otherwise it marks each tile with AdaptiveTileFlag 0 and leaves those
    ''' fields at their defaults.
    ''' </summary>
    Friend WithEvents chkAdaptiveTile As System.Windows.Forms.CheckBox
    Friend WithEvents cmbRacksForAdaptive As System.Windows.Forms.ComboBox
    Friend WithEvents txtSensorHgh As System.Windows.Forms.TextBox
    Friend WithEvents cmbSensorHghUnit As System.Windows.Forms.ComboBox

#Region "tile objects"
#End Region

    ''' <summary>
    ''' Its CheckState is copied into the tile record's inds field.
    ''' </summary>
    Friend WithEvents createindividualtile As System.Windows.Forms.CheckBox

#Region "tiles"

    ''' <summary>
    ''' Fills cableObject(cable_count) from the create-cable controls and draws it. CDbl throws on
    ''' non-numeric open, length or width text, before anything is drawn.
    ''' </summary>
    Public Sub cableUpdate(ByVal org_x As Double, ByVal org_y As Double)
        cableObject(cable_count).name = createCableName.Text
        ' Click position as a distance from the origin in graph units, e.g. org_x 250, Origin_x
        ' 50, convertGraphLength 20 gives 10.
        cableObject(cable_count).x = (org_x - Origin_x) / convertGraphLength
        cableObject(cable_count).z = (org_y - Origin_y) / convertGraphLength
        cableObject(cable_count).xunit = createCabeXUnit.SelectedIndex
        cableObject(cable_count).zunit = createCableZUnit.SelectedIndex
        cableObject(cable_count).open = CDbl(createCableOpen.Text)
        cableObject(cable_count).openunit = createCableOpenunit.SelectedIndex
        cableObject(cable_count).clr = createCableColor.BackColor
        cableObject(cable_count).flag = True
        cableObject(cable_count).visibility = True
        cableObject(cable_count).len = CDbl(createCabelLen.Text)
        cableObject(cable_count).wid = CDbl(createCabelWid.Text)
        cableObject(cable_count).lenunit = createCabelLenunit.SelectedIndex
        cableObject(cable_count).widunit = createCabelWidunit.SelectedIndex
        ' The drawing position must be derived here, while x and z still hold the raw graph
        ' distance; the rewrite below changes them to the chosen unit.
        Dim cable_x As Double = ((returntofeetindex(cableObject(cable_count).x, 0) * convertGraphLength) + Origin_x)
        Dim cable_y As Double = ((returntofeetindex(cableObject(cable_count).z, 0) * convertGraphLength) + Origin_y)
        ' Length and width, unlike position, are converted with their own unit indexes before
        ' scaling to drawing size.
        Dim len As Double = returntofeetindex(cableObject(cable_count).len, cableObject(cable_count).lenunit) * convertGraphLength
        Dim wid As Double = returntofeetindex(cableObject(cable_count).wid, cableObject(cable_count).widunit) * convertGraphLength
        createCableObject(cable_x, cable_y, len, wid, cableObject(cable_count).clr, cableObject(cable_count).name, cable_count)
        cableObject(cable_count).x = returnUsingUnit(cableObject(cable_count).x, cableObject(cable_count).xunit)
        cableObject(cable_count).z = returnUsingUnit(cableObject(cable_count).z, cableObject(cable_count).zunit)
    End Sub

    ''' <summary>
    ''' Builds grilobject(gril_count) from values already held in GrillModule rather than from
    ''' controls, then draws the grill group with n copies.
    ''' </summary>
    Public Sub grilUpdate(ByVal org_x As Double, ByVal org_y As Double)
        grilobject(gril_count).name = GrillModule.name
        grilobject(gril_count).align = GrillModule.align
        grilobject(gril_count).xdist = (org_x - Origin_x) / convertGraphLength
        grilobject(gril_count).zdist = (org_y - Origin_y) / convertGraphLength
        grilobject(gril_count).num = GrillModule.numg
        grilobject(gril_count).xunit = GrillModule.xunit
        grilobject(gril_count).num = GrillModule.numg
        grilobject(gril_count).xunit = GrillModule.xunit
        grilobject(gril_count).zunit = GrillModule.zunit
        grilobject(gril_count).len = GrillModule.lenh
        grilobject(gril_count).wid = GrillModule.widh
        grilobject(gril_count).lunit = GrillModule.lunit
        grilobject(gril_count).wunit = GrillModule.wunit
        grilobject(gril_count).visibility = True
        grilobject(gril_count).flag2 = True
        Dim i As Integer, b_x, b_y, len, wid As Double
        Dim n As Integer = grilobject(gril_count).num
        grilobject(gril_count).perOpenArea = GrillModule.peropenAreainput
        grilobject(gril_count).perOpenAreaUnit = GrillModule.peropenAreaUnit
        grilobject(gril_count).inds = GrillModule.inds
        grilobject(gril_count).color = GrillModule.clr
        grilobject(gril_count).flag = True
        ' Computed before xdist and zdist are rewritten to the chosen unit on the next lines, so
        ' the drawing uses the raw graph distance.
        b_x = (returntofeetindex(grilobject(gril_count).xdist, 0) * convertGraphLength) + Origin_x
        b_y = ((returntofeetindex(grilobject(gril_count).zdist, 0) * convertGraphLength) + Origin_y)
        grilobject(gril_count).xdist = returnUsingUnit(grilobject(gril_count).xdist, grilobject(gril_count).xunit)
        grilobject(gril_count).zdist = returnUsingUnit(grilobject(gril_count).zdist, grilobject(gril_count).zunit)
        len = returntofeetindex(grilobject(gril_count).len, grilobject(gril_count).lunit) * convertGraphLength
        wid = returntofeetindex(grilobject(gril_count).wid, grilobject(gril_count).wunit) * convertGraphLength
        createGrilObject(b_x, b_y, len, wid, grilobject(gril_count).name, grilobject(gril_count).color, grilobject(gril_count).align, gril_count, n)
    End Sub

    ''' <summary>
    ''' Builds a tile group of tilesNum tiles at the click point. Every tile gets the same open
    ''' area, make, model and adaptive settings from the form.
    ''' </summary>
    Public Sub tileUpdate(ByVal org_x As Double, ByVal org_y As Double)
        tileobject(tile_count).name = tileName.Text
        tileobject(tile_count).align = alignVent.SelectedIndex
        tileobject(tile_count).xdist = (org_x - Origin_x) / convertGraphLength
        tileobject(tile_count).zdist = (org_y - Origin_y) / convertGraphLength
        ' Parsed as a double first, so text such as "2.6" is accepted and rounded by CInt to 3.
        tileobject(tile_count).num = CInt(CDbl(tilesNum.Text))
        tileobject(tile_count).xunit = tileXUnit.SelectedIndex
        tileobject(tile_count).zunit = tileZUnit.SelectedIndex
        tileobject(tile_count).visibility = True
        Dim i As Integer, b_x, b_y, len, wid As Double
        Dim n As Integer = tileobject(tile_count).num
        ' ReDim with n gives n+1 slots (0 to n); the loop below fills only 0 to n-1, so slot n
        ' keeps its default. With n of 0 the loop does not run.
        ReDim tileobject(tile_count).perOpenArea(n)
        ReDim tileobject(tile_count).perOpenAreaUnit(n)
        ReDim tileobject(tile_count).tileMake(n)
        ReDim tileobject(tile_count).tileModel(n)
        ReDim tileobject(tile_count).AdaptiveTileFlag(n)
        ReDim tileobject(tile_count).RackName(n)
        ReDim tileobject(tile_count).SensorHeight(n)
        ReDim tileobject(tile_count).SensorHghUnit(n)


        For i = 0 To n - 1
            tileobject(tile_count).perOpenArea(i) = CDbl(createTilePOA.Text)
            tileobject(tile_count).perOpenAreaUnit(i) = createTilePOAunit.SelectedIndex
            tileobject(tile_count).tileMake(i) = createTileMake.SelectedItem
            tileobject(tile_count).tileModel(i) = createTileModel.SelectedItem
            If chkAdaptiveTile.Checked = True Then
                tileobject(tile_count).AdaptiveTileFlag(i) = 1
                ' Requires a rack to be selected; SelectedItem is Nothing otherwise and ToString
                ' would throw.
                tileobject(tile_count).RackName(i) = cmbRacksForAdaptive.SelectedItem.ToString()
                tileobject(tile_count).SensorHeight(i) = CDbl(txtSensorHgh.Text)
                tileobject(tile_count).SensorHghUnit(i) = cmbSensorHghUnit.SelectedIndex
            Else
                tileobject(tile_count).AdaptiveTileFlag(i) = 0
            End If
        Next i
        tileobject(tile_count).inds = createindividualtile.CheckState
        tileobject(tile_count).color = createTileColor.BackColor
        tileobject(tile_count).flag = True
        b_x = (returntofeetindex(tileobject(tile_count).xdist, 0) * convertGraphLength) + Origin_x
        b_y = ((returntofeetindex(tileobject(tile_count).zdist, 0) * convertGraphLength) + Origin_y)
        ' Done after b_x and b_y are computed so the drawing position is not affected by the unit
        ' change.
        tileobject(tile_count).xdist = returnUsingUnit(tileobject(tile_count).xdist, tileobject(tile_count).xunit)
        tileobject(tile_count).zdist = returnUsingUnit(tileobject(tile_count).zdist, tileobject(tile_count).zunit)
        ' Tile size is the fixed TILE_SIZE scaled to the drawing, with no unit conversion, unlike
        ' cable and grill dimensions.
        len = TILE_SIZE * convertGraphLength
        wid = TILE_SIZE * convertGraphLength

        createTileObject(b_x, b_y, len, wid, tileobject(tile_count).name, tileobject(tile_count).color, tileobject(tile_count).align, tile_count, n)
    End Sub

#End Region
End Class
