' Restores a saved rack's columns, loads the server library from .def files, draws the rack's unit
' scale, and handles mouse and key input on the server, blank and gap labels. FillServerList fills
' ArrServerFromLib and then calls FilterServers. Clicking a label fills the detail controls from
' that list or from ArrServerInRack, matched on the label's Name. Mouse down on a palette label
' clones it in place and starts a copy drag of the original. Panel names (pnlRack, pnlServers,
' pnlBlank, pnlGap) decide colors and behavior, and StoreRackServerInfo writes objRack into the
' ArrRackInfo slot chosen in cmbRacks, so that slot must already exist, which LoadRackInfo
' provides when a saved rack matches.
#Region " Imports "

Imports System.Windows.Forms.Form
Imports System.IO
Imports PriroLio.GrillModule
Imports System.Drawing.Imaging

#End Region

Partial Public Class RackBuilderForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the first saved entry in ArrAllRackInfo whose first column has the current
    ''' RackUnitName and rebuilds ArrRackInfo from its columns. If no entry matches, ArrRackInfo,
    ''' flag and SetDefaultFlag are left untouched.
    ''' </summary>
    Private Sub LoadRackInfo()
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim k As Integer = 0
        For i = 0 To ArrAllRackInfo.Count - 1
            Dim ColArr() As Object
            ColArr = ArrAllRackInfo.Item(i)
            Dim storedRack As New RackBuilderVO
            ' Each ArrAllRackInfo item is an Object array of RackBuilderVO columns, and element 0
            ' stands for the whole entry when matching names. An entry with Nothing there is
            ' skipped.
            storedRack = ColArr(0)
            If Not storedRack Is Nothing Then
                If storedRack.RackUnitName = ObjRackBuilder.RackUnitName Then
                    'loading the columns to Variant
                    ColArr = ArrAllRackInfo.Item(i)
                    ' ArrRackInfo is first sized to the number of stored columns, so index j below
                    ' always has a slot.
                    ReDim ArrRackInfo(ColArr.Count - 1)
                    For j = 0 To ColArr.Count - 1
                        Dim tempObjRack As New RackBuilderVO
                        Dim ReloadObjRackInfo As New RackBuilderVO
                        tempObjRack = ColArr(j)

                        Dim m As Integer = 0
                        Dim ReloadArr As New ArrayList
                        ' Each server record is rebuilt as a new ServerVO with every field copied,
                        ' so edits made through ArrRackInfo do not reach the stored server objects
                        ' in ArrAllRackInfo.
                        For m = 0 To tempObjRack.ArrServerInfo.Count - 1
                            Dim tempObjServer As New ServerVO
                            Dim ReloadObjServer As New ServerVO
                            tempObjServer = tempObjRack.ArrServerInfo(m)
                            ReloadObjServer.EndLocation = tempObjServer.EndLocation
                            ReloadObjServer.FlowRate = tempObjServer.FlowRate
                            ReloadObjServer.FlowRateUnit = tempObjServer.FlowRateUnit
                            ReloadObjServer.HeatLoad = tempObjServer.HeatLoad
                            ReloadObjServer.HeatLoadUnit = tempObjServer.HeatLoadUnit
                            ReloadObjServer.DeratedHeatLoad = tempObjServer.DeratedHeatLoad
                            ReloadObjServer.DeratedPerc = tempObjServer.DeratedPerc
                            ReloadObjServer.LastBlockFlag = tempObjServer.LastBlockFlag
                            ReloadObjServer.Make = tempObjServer.Make
                            ReloadObjServer.Model = tempObjServer.Model
                            ReloadObjServer.Name = tempObjServer.Name
                            ReloadObjServer.Size = tempObjServer.Size
                            ReloadObjServer.StartLocation = tempObjServer.StartLocation
                            ReloadObjServer.TempRise = tempObjServer.TempRise
                            ReloadObjServer.TempRiseUnit = tempObjServer.TempRiseUnit
                            ReloadObjServer.ThermalSpec = tempObjServer.ThermalSpec
                            ReloadObjServer.Type = tempObjServer.Type
                            ReloadObjServer.x = tempObjServer.x
                            ReloadObjServer.y1 = tempObjServer.y1
                            ReloadObjServer.y2 = tempObjServer.y2
                            ReloadObjServer.z = tempObjServer.z
                            ReloadArr.Add(ReloadObjServer)
                        Next
                        ' The rebuilt column gets the new server list, then its rack fields are
                        ' copied one by one from the stored column.
                        ReloadObjRackInfo.ArrServerInfo = ReloadArr
                        ReloadObjRackInfo.FlowRate = tempObjRack.FlowRate
                        ReloadObjRackInfo.FlowRateUnit = tempObjRack.FlowRateUnit
                        ReloadObjRackInfo.HeatLoad = tempObjRack.HeatLoad
                        ReloadObjRackInfo.HeatLoadUnit = tempObjRack.HeatLoadUnit
                        ReloadObjRackInfo.IndividualFlag = tempObjRack.IndividualFlag
                        ReloadObjRackInfo.IndvRackNames = tempObjRack.IndvRackNames
                        ReloadObjRackInfo.NoOfRacks = tempObjRack.NoOfRacks
                        ReloadObjRackInfo.RackHeight = tempObjRack.RackHeight
                        ReloadObjRackInfo.RackLength = tempObjRack.RackLength
                        ReloadObjRackInfo.RackUnitName = tempObjRack.RackUnitName
                        ReloadObjRackInfo.RackWidth = tempObjRack.RackWidth
                        ReloadObjRackInfo.SizeOfRack = tempObjRack.SizeOfRack
                        ReloadObjRackInfo.TempRise = tempObjRack.TempRise
                        ReloadObjRackInfo.TempRiseUnit = tempObjRack.TempRiseUnit
                        ReloadObjRackInfo.ThermalSpec = tempObjRack.ThermalSpec
                        ReloadObjRackInfo.ThermalSpeciFlag = tempObjRack.ThermalSpeciFlag
                        ReloadObjRackInfo.TotServers = tempObjRack.TotServers
                        ReloadObjRackInfo.TotSizeofRack = tempObjRack.TotSizeofRack
                        ReloadObjRackInfo.RackHeatLoadUnit = tempObjRack.RackHeatLoadUnit
                        ReloadObjRackInfo.RackFlowRateUnit = tempObjRack.RackFlowRateUnit
                        ReloadObjRackInfo.RackRowHeatLoadUnit = tempObjRack.RackRowHeatLoadUnit
                        ReloadObjRackInfo.RackRowFlowRateUnit = tempObjRack.RackRowFlowRateUnit
                        ArrRackInfo(j) = ReloadObjRackInfo
                        ' These combos are set on every column pass, so the units of the last
                        ' stored column are the ones left showing.
                        Me.cmbColHeatLoadUnit.SelectedIndex = tempObjRack.RackHeatLoadUnit
                        Me.cmbColFlowRateUnit.SelectedIndex = tempObjRack.RackFlowRateUnit
                        Me.cmbTotHeatLoadUnit.SelectedIndex = tempObjRack.RackRowHeatLoadUnit
                        Me.cmbTotFlowRateUnit.SelectedIndex = tempObjRack.RackRowFlowRateUnit
                    Next
                    ' Resizes to the rack count now in ObjRackBuilder while keeping loaded
                    ' columns. With 3 stored columns and NoOfRacks = 5, slots 3 and 4 become
                    ' Nothing; with NoOfRacks = 2 the third column is dropped.
                    ReDim Preserve ArrRackInfo(ObjRackBuilder.NoOfRacks - 1)
                    ' Only the first matching entry is used; the early exit stops the search once
                    ' it is loaded.
                    flag = True
                    SetDefaultFlag = 0
                    Exit Sub
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates a fresh objRack and puts the unit combos and flow rate box back to their starting
    ''' values.
    ''' </summary>
    Private Sub SetDefaults()
        'Loading defaults

        objRack = New RackBuilderVO
        cmbSpec.SelectedIndex = 0
        ' These index-1 settings are replaced a few lines down by pwUnit, frUnit and tmUnit, so
        ' those fields decide the final selections.
        cmbHeatUnit.SelectedIndex = 1
        cmbFlowRateUnit.SelectedIndex = 1
        cmbTempRiseUnit.SelectedIndex = 1
        txtFlowRate.Text = 0.007
        cmbHeatUnit.SelectedIndex = pwUnit
        cmbFlowRateUnit.SelectedIndex = frUnit
        cmbTempRiseUnit.SelectedIndex = tmUnit

        'Total Column Load 
        cmbTotHeatLoadUnit.SelectedIndex = 1
        ' Unlike the server combos, the total-column combos stay at index 1 and do not follow
        ' pwUnit or frUnit.
        cmbTotFlowRateUnit.SelectedIndex = 1

        'Individual Server Load
        cmbIndHeatLoadUnit.SelectedIndex = pwUnit
        ' Individual-load combos follow the same unit fields as the server combos above.
        cmbIndFlowRateUnit.SelectedIndex = frUnit
        cmbIndTempRiseUnit.SelectedIndex = tmUnit
    End Sub
    ''' <summary>
    ''' Rebuilds the library list and palette from every .def file in Path, but only when
    ''' AddToLibFlag is 0. Either way it ends by calling FilterServers, so a non-zero flag just
    ''' refilters the current list.
    ''' </summary>
    Private Sub FillServerList(ByVal Path As String)
        If AddToLibFlag = 0 Then
            ArrServerFromLib.Clear()
            ' Clearing the palette and resetting top1 goes with clearing ArrServerFromLib, so the
            ' labels and the list start empty together.
            pnlServers.Controls.Clear()
            top1 = 0
            Dim di As New DirectoryInfo(Path)
            Dim aryFi As FileInfo() = di.GetFiles("*.def")
            Dim fi As FileInfo
            Dim fnmArry As FileStream
            Dim NumberFormatInfo As New System.Globalization.NumberFormatInfo()
            ' A fixed "." separator makes the numbers parse the same on any machine culture, so
            ' "12.5" reads as 12.5 even where the comma is the decimal mark.
            NumberFormatInfo.NumberDecimalSeparator = "."
            For Each fi In aryFi
                ' The server name is the file name up to its last dot: "abc.def" gives "abc",
                ' "a.b.def" gives "a.b".
                Dim FilName As String = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                Dim obj As New ServerVO
                Dim filLoad As String
                filLoad = Path & "\" & fi.Name
                fnmArry = New FileStream(filLoad, FileMode.Open)

                Dim sr As New StreamReader(fnmArry)
                Try
                ' The first eight lines are skipped; after them, field order is fixed: make,
                ' model, size, thermal spec, heat load, its unit, derated load, derating percent,
                ' temperature rise, its unit, flow rate, its unit.
                sr.ReadLine()
                sr.ReadLine()
                sr.ReadLine()
                sr.ReadLine()
                sr.ReadLine()
                sr.ReadLine()
                sr.ReadLine()
                sr.ReadLine() 'Type
                obj.Make = sr.ReadLine()
                Dim makeIndex As Integer
                Dim flg As Integer = 0
                ' An exact, case-sensitive text match keeps each make in cmbMake once, so a second
                ' file with the same make adds nothing.
                For makeIndex = 0 To cmbMake.Items.Count - 1
                    If cmbMake.Items.Item(makeIndex).ToString = obj.Make Then
                        flg = 1
                        Exit For
                    End If
                Next
                If flg = 0 Then cmbMake.Items.Add(obj.Make)
                obj.Model = sr.ReadLine()
                obj.Size = sr.ReadLine()
                obj.ThermalSpec = sr.ReadLine
                obj.HeatLoad = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                obj.HeatLoadUnit = sr.ReadLine()
                obj.DeratedHeatLoad = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                obj.DeratedPerc = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                obj.TempRise = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                obj.TempRiseUnit = sr.ReadLine()
                obj.FlowRate = Convert.ToDouble(sr.ReadLine(), NumberFormatInfo)
                obj.FlowRateUnit = sr.ReadLine()
                obj.Name = FilName
                obj.Type = "Server"
                ' A record is added only after all its fields have parsed, so a failing file adds
                ' nothing for itself.
                ArrServerFromLib.Add(obj)
                Finally
                sr.Close()
                fnmArry.Close()
                fnmArry.Dispose()
                End Try
            Next fi
        End If
        FilterServers()


    End Sub

    ''' <summary>
    ''' Selects the pressed label through Label_MouseClick, then, for labels outside pnlRack, leaves
    ''' an identical copy in the palette and drags the original.
    ''' </summary>
    Public Sub Label_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim lbl As System.Windows.Forms.Label = CType(sender, System.Windows.Forms.Label)
            Label_MouseClick(sender, e)
            ' Labels already in pnlRack are only selected here, never cloned or dragged.
            If lbl.Parent.Name <> "pnlRack" Then
                Dim newLabel As New System.Windows.Forms.Label
                newLabel.Height = lbl.Height
                newLabel.Width = lbl.Width
                newLabel.Top = lbl.Top
                newLabel.Left = lbl.Left
                ' The clone keeps the original's Name, which is what later lookups in
                ' ArrServerFromLib and ArrServerInRack match on.
                newLabel.Name = lbl.Name
                newLabel.Text = lbl.Text
                newLabel.BackColor = Color.PaleGreen
                newLabel.BorderStyle = BorderStyle.FixedSingle
                newLabel.FlatStyle = FlatStyle.Flat
                newLabel.TextAlign = ContentAlignment.MiddleCenter
                lbl.BorderStyle = BorderStyle.FixedSingle
                ' The clone gets the MouseDown, MouseEnter, MouseLeave and MouseClick handlers so
                ' it can itself be dragged and selected, but not the MouseUp or KeyDown handlers.
                AddHandler newLabel.MouseDown, AddressOf Label_MouseDown
                AddHandler newLabel.MouseEnter, AddressOf Label_MouseEnter
                AddHandler newLabel.MouseLeave, AddressOf Label_MouseLeave
                AddHandler newLabel.MouseClick, AddressOf Label_MouseClick
                Dim Dataobj As DataObject = New DataObject()
                ' The dragged payload is the original label, stored under its own type as the data
                ' format; the clone stays behind in its place.
                Dataobj.SetData(lbl)
                If newLabel.Height = 30 Then
                    Me.toolTip1.SetToolTip(newLabel, newLabel.Text)
                Else
                    Me.toolTip1.SetToolTip(newLabel, newLabel.Text)
                End If
                ' Each palette keeps its own color for the clone: green for servers, pink for
                ' blanks, yellow for gaps.
                If lbl.Parent.Name = "pnlServers" Then
                    newLabel.BackColor = Color.PaleGreen
                    pnlServers.Controls.Add(newLabel)
                    pnlServers.Refresh()
                    pnlServers.ResumeLayout()
                End If
                If lbl.Parent.Name = "pnlBlank" Then
                    newLabel.BackColor = Color.Pink
                    pnlBlank.Controls.Add(newLabel)
                    pnlBlank.Refresh()
                    pnlBlank.ResumeLayout()
                End If
                If lbl.Parent.Name = "pnlGap" Then
                    newLabel.BackColor = Color.LightYellow
                    pnlGap.Controls.Add(newLabel)
                    pnlGap.Refresh()
                    pnlGap.ResumeLayout()
                End If
                ' DoDragDrop blocks until the drop ends, so the recoloring below runs after the
                ' drop.
                lbl.DoDragDrop(Dataobj, DragDropEffects.Copy)

                ' After the drag, library labels named like the dragged one are highlighted
                ' SteelBlue and all others go back to PaleGreen.
                For Each c As Control In pnlServers.Controls
                    Dim SelectedLbl As Label = CType(c, Label)
                    If SelectedLbl.Name <> lbl.Name Then
                        SelectedLbl.BackColor = Color.PaleGreen
                    Else
                        SelectedLbl.BackColor = Color.SteelBlue
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Puts blank and gap labels back to their panel color when the pointer leaves; server labels
    ''' keep their color so a selection highlight stays.
    ''' </summary>
    Public Sub Label_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim SelectedLbl As System.Windows.Forms.Label = CType(sender, Label)
            If SelectedLbl.Parent.Name = "pnlBlank" Then
                SelectedLbl.BackColor = Color.Pink
            End If
            If SelectedLbl.Parent.Name = "pnlGap" Then
                SelectedLbl.BackColor = Color.LightYellow
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub Label_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' On any button other than the left one, shows ContextMenuStrip1 at the click point, in the
    ''' label's own coordinates, and records the label in delLbl.
    ''' </summary>
    Public Sub Label_Mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim SelectedLbl As System.Windows.Forms.Label = CType(sender, System.Windows.Forms.Label)
            If e.Button <> MouseButtons.Left Then
                ContextMenuStrip1.Show(SelectedLbl, New Point(e.X, e.Y))
                delLbl = SelectedLbl
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the clicked label as selected, resets the highlight of other rack labels, and fills
    ''' the detail controls from the library record or rack record with the same Name.
    ''' </summary>
    Public Sub Label_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim SelectedLbl As System.Windows.Forms.Label = CType(sender, System.Windows.Forms.Label)
            ' delLbl always holds the last clicked label, whether or not the context menu opens.
            delLbl = SelectedLbl
            SelectedLbl.Focus()
            If SelectedLbl.Parent.Name = "pnlRack" Then
                Selected = 1
            End If
            If SelectedLbl.Parent.Name = "pnlServers" Then
                Selected = 1
            End If
            ' Only a left click gives the SteelBlue highlight; other buttons still select and load
            ' details.
            If e.Button = MouseButtons.Left Then
                SelectedLbl.BackColor = Color.SteelBlue
            End If

            For Each c As Control In pnlRack.Controls
                Dim SelectedID As String
                Dim RackLbl As Control = c
                If RackLbl.Name <> SelectedLbl.Name Then
                    ' Rack label names are expected to hold an underscore: the part before the
                    ' first one picks the color, so "gap_3" gives "gap". A name without an
                    ' underscore makes Substring throw, and the Catch below shows the message.
                    SelectedID = RackLbl.Name.Substring(0, RackLbl.Name.IndexOf("_"))
                    If SelectedID.ToLower = "gap" Then
                        RackLbl.BackColor = Color.LightYellow
                    ElseIf SelectedID.ToLower = "blank" Then
                        RackLbl.BackColor = Color.Pink
                    Else
                        ' A server label in the rack that is highlighted or green goes back to
                        ' PaleGreen, and every library label is reset with it.
                        If RackLbl.BackColor = Color.SteelBlue Or RackLbl.BackColor = Color.PaleGreen Then
                            RackLbl.BackColor = Color.PaleGreen
                            For Each d As Control In pnlServers.Controls
                                Dim LibLbl As Control = d
                                LibLbl.BackColor = Color.PaleGreen
                            Next
                        End If
                    End If
                End If
            Next
            ' For a library label, each ArrServerFromLib record whose Name equals the label's Name
            ' is loaded into the editable server fields, with location fields hidden and derating
            ' shown as 100.
            If SelectedLbl.Parent.Name = "pnlServers" Then
                Dim i As Integer = 0
                For i = 0 To ArrServerFromLib.Count - 1
                    Dim objFromLib As New ServerVO
                    objFromLib = ArrServerFromLib(i)
                    If Not objFromLib Is Nothing Then
                        If objFromLib.Name = SelectedLbl.Name Then
                            Me.tabServerSpeci.Enabled = True
                            Me.txtServerSize.Enabled = True
                            Me.cmbSpec.Enabled = True
                            Me.txtHeatLoad.Enabled = True
                            Me.cmbHeatUnit.Enabled = True
                            Me.txtTempRise.Enabled = True
                            Me.cmbTempRiseUnit.Enabled = True
                            Me.txtFlowRate.Enabled = True
                            Me.cmbFlowRateUnit.Enabled = True
                            Me.btnEstimate.Enabled = True
                            Me.cmbMake.Enabled = True
                            Me.btnDelFromLib.Enabled = True
                            Me.btnUpdate.Enabled = True

                            Me.btnAddToLib.Enabled = False

                            Me.txtServerName.ReadOnly = True
                            lblLocation.Visible = False
                            txtFromLoc.Visible = False
                            txtToLoc.Visible = False
                            Label11.Visible = False
                            txtDerating.Enabled = False

                            cmbMake.SelectedItem = objFromLib.Make
                            txtServerName.Text = objFromLib.Model
                            txt1.Text = objFromLib.Model
                            txtServerSize.Text = objFromLib.Size
                            txtType.Text = objFromLib.Type
                            txtHeatLoad.Text = objFromLib.HeatLoad
                            txtTempRise.Text = objFromLib.TempRise
                            txtFlowRate.Text = objFromLib.FlowRate
                            txtDerating.Text = "100"

                            HeatIndex = objFromLib.HeatLoadUnit
                            FlowIndex = objFromLib.FlowRateUnit
                            TempriseIndex = objFromLib.TempRiseUnit

                            cmbHeatUnit.SelectedIndex = objFromLib.HeatLoadUnit
                            cmbTempRiseUnit.SelectedIndex = objFromLib.TempRiseUnit
                            cmbFlowRateUnit.SelectedIndex = objFromLib.FlowRateUnit
                            cmbSpec.SelectedIndex = objFromLib.ThermalSpec
                            txtFromLoc.Text = objFromLib.StartLocation
                            txtToLoc.Text = objFromLib.EndLocation
                            HeatIndex = objFromLib.HeatLoadUnit
                            FlowIndex = objFromLib.FlowRateUnit
                            TempriseIndex = objFromLib.TempRiseUnit
                            ' Library deletion is offered only when the make is exactly "User
                            ' Defined".
                            If cmbMake.SelectedItem = "User Defined" Then
                                btnDelFromLib.Enabled = True
                            Else
                                btnDelFromLib.Enabled = False
                            End If
                        End If
                    End If
                Next
            End If
            Dim j As Integer = 0
            ' Without a rack server list, only the library details above apply.
            If ArrServerInRack Is Nothing Then
                Exit Sub
            End If
            ' A rack record with the clicked Name is searched next, so if one also exists it
            ' overwrites any library values just loaded. The first match ends the method.
            For j = 0 To ArrServerInRack.Count - 1
                Dim objInRack As New ServerVO
                objInRack = ArrServerInRack(j)
                If objInRack.Type = "Server" Then
                    If objInRack.Name = SelectedLbl.Name Then
                        ' Size can be edited only when the clicked label is not inside pnlRack.
                        If SelectedLbl.Parent.Name = "pnlRack" Then
                            Me.txtServerSize.Enabled = False
                        Else
                            Me.txtServerSize.Enabled = True
                        End If
                        Me.tabIndividual.Visible = False
                        Me.tabServerSpeci.Visible = True
                        Me.tabServerSpeci.Enabled = True
                        Me.cmbHeatUnit.Enabled = True
                        Me.txtDerating.Enabled = True
                        Me.cmbTempRiseUnit.Enabled = True
                        Me.cmbFlowRateUnit.Enabled = True

                        lblLocation.Visible = True
                        txtFromLoc.Visible = True
                        txtToLoc.Visible = True
                        Label11.Visible = True
                        btnDelFromLib.Enabled = True
                        btnUpdate.Enabled = True
                        btnAddToLib.Enabled = False
                        txtServerName.ReadOnly = True

                        cmbMake.SelectedItem = objInRack.Make
                        txtServerName.Text = objInRack.Model
                        txt1.Text = objInRack.Name
                        txtServerSize.Text = objInRack.Size
                        txtType.Text = objInRack.Type
                        txtHeatLoad.Text = objInRack.HeatLoad
                        txtTempRise.Text = objInRack.TempRise
                        txtFlowRate.Text = objInRack.FlowRate
                        txtDerating.Text = objInRack.DeratedPerc
                        HeatIndex = objInRack.HeatLoadUnit
                        FlowIndex = objInRack.FlowRateUnit
                        TempriseIndex = objInRack.TempRiseUnit
                        cmbHeatUnit.SelectedIndex = objInRack.HeatLoadUnit
                        cmbTempRiseUnit.SelectedIndex = objInRack.TempRiseUnit
                        cmbFlowRateUnit.SelectedIndex = objInRack.FlowRateUnit
                        cmbSpec.SelectedIndex = objInRack.ThermalSpec
                        txtFromLoc.Text = objInRack.StartLocation
                        txtToLoc.Text = objInRack.EndLocation
                        HeatIndex = objInRack.HeatLoadUnit
                        FlowIndex = objInRack.FlowRateUnit
                        TempriseIndex = objInRack.TempRiseUnit
                        ' Thermal fields stay editable only for a "user defined" make, compared
                        ' here without case. For any other make they are read-only, and make and
                        ' type are locked in both cases.
                        If cmbMake.SelectedItem.ToString.ToLower = "user defined" Then
                            Me.cmbSpec.Enabled = True
                            Me.txtHeatLoad.Enabled = True
                            Me.txtTempRise.Enabled = True
                            Me.txtFlowRate.Enabled = True
                            Me.btnEstimate.Enabled = True
                            Me.cmbMake.Enabled = False
                            Me.txtServerName.Enabled = True
                            Me.txtType.Enabled = False
                        Else
                            Me.cmbSpec.Enabled = False
                            Me.txtHeatLoad.Enabled = False
                            Me.txtTempRise.Enabled = False
                            Me.txtFlowRate.Enabled = False
                            Me.btnEstimate.Enabled = False
                            Me.cmbMake.Enabled = False
                            Me.txtServerName.Enabled = False
                            Me.txtType.Enabled = False
                        End If
                        If cmbMake.SelectedItem = "User Defined" Then
                            btnDelFromLib.Enabled = True
                        Else
                            btnDelFromLib.Enabled = False
                        End If
                        ' Both cases lock cmbMake, and only the first rack record with this name
                        ' is shown.
                        Exit Sub
                    End If
                Else
                    ' A rack entry that is not of type "Server" shows only its size, type, name
                    ' and locations. Thermal fields are zeroed or cleared and every editing
                    ' control is disabled.
                    If objInRack.Name = SelectedLbl.Name Then
                        Me.tabServerSpeci.Enabled = True
                        Me.txtServerSize.Text = objInRack.Size
                        Me.txtType.Text = objInRack.Type
                        Me.txtServerName.Text = objInRack.Name
                        Me.cmbSpec.SelectedIndex = -1
                        Me.txtHeatLoad.Text = 0
                        Me.cmbHeatUnit.SelectedIndex = -1
                        Me.txtDerating.Text = 0
                        Me.txtTempRise.Text = 0
                        Me.cmbTempRiseUnit.SelectedIndex = -1
                        Me.txtFlowRate.Text = 0
                        Me.cmbFlowRateUnit.SelectedIndex = -1
                        Me.txtFromLoc.Text = objInRack.StartLocation
                        Me.txtToLoc.Text = objInRack.EndLocation
                        Me.txtDerating.Enabled = False
                        Me.btnDelFromLib.Enabled = False
                        Me.btnUpdate.Enabled = False
                        Me.btnAddToLib.Enabled = False
                        Me.txtServerSize.Enabled = False
                        Me.cmbSpec.Enabled = False
                        Me.txtHeatLoad.Enabled = False
                        Me.cmbHeatUnit.Enabled = False
                        Me.txtTempRise.Enabled = False
                        Me.cmbTempRiseUnit.Enabled = False
                        Me.txtFlowRate.Enabled = False
                        Me.cmbFlowRateUnit.Enabled = False
                        Me.btnEstimate.Enabled = False
                        Me.cmbMake.Enabled = False
                        lblLocation.Visible = True
                        txtFromLoc.Visible = True
                        txtToLoc.Visible = True
                        Label11.Visible = True
                        Exit Sub
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Delete on a label inside pnlRack runs AddToolStripMenuItem_Click with the key arguments, so
    ''' the key acts like that menu item. Any exception here is swallowed without a message.
    ''' </summary>
    Public Sub Label_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Dim lbl As Label = CType(sender, Label)
            ' Both the key name and the key value must equal Delete.
            If e.KeyCode.ToString().ToLower() = "delete" And e.KeyValue = Keys.Delete Then
                If lbl.Parent.Name = "pnlRack" Then
                    AddToolStripMenuItem_Click(sender, e)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Lists one entry per rack, named from RackUnitName with a 1-based suffix: unit "R" with
    ''' NoOfRacks = 2 gives "R_1" and "R_2".
    ''' </summary>
    Private Sub FillRackCombo()
        cmbRacks.Items.Clear()
        Dim i As Integer
        For i = 0 To ObjRackBuilder.NoOfRacks - 1
            cmbRacks.Items.Add(ObjRackBuilder.RackUnitName.ToString & "_" & (i + 1).ToString)
            ' RackNames is added to but not cleared here, so each call appends the names again.
            RackNames.Add(ObjRackBuilder.RackUnitName.ToString & "_" & (i + 1).ToString)
        Next
        ' Needs NoOfRacks of at least 1; with no items, setting index 0 throws.
        cmbRacks.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Empties pnlRack and disposes the labels it held, with the fonts they were given.
    ''' </summary>
    Private Sub clearRackPanel()
        ' The controls are copied out first, because disposing a control removes it from its
        ' parent's collection and would change the collection while it is being walked.
        Dim oldControls(pnlRack.Controls.Count - 1) As Control
        pnlRack.Controls.CopyTo(oldControls, 0)
        pnlRack.Controls.Clear()
        For Each oldCtl As Control In oldControls
            Dim oldFont As Font = oldCtl.Font
            oldCtl.Dispose()
            ' A label without its own font reports its parent's or the default font, and disposing
            ' that shared font would break pnlRack and other controls, so only a font owned by the
            ' label is disposed.
            If oldFont IsNot Control.DefaultFont AndAlso oldFont IsNot pnlRack.Font Then
                oldFont.Dispose()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sizes the rack panels from the rack height, redraws the numbered unit scale beside them, and
    ''' resets the placement range.
    ''' </summary>
    Private Sub GenrateRack()
        Dim NumberFormatInfo As New System.Globalization.NumberFormatInfo()
        NumberFormatInfo.NumberDecimalSeparator = "."
        clearRackPanel()
        Dim RSz As Double = ObjRackBuilder.RackHeight
        ' Height in units is RackHeight * 12 / Usize, truncated: with RackHeight 6 and Usize 1.75
        ' that is 72 / 1.75 = 41.14, so MaxRackSize is 41.
        RSz = (RSz * 12) / Usize
        MaxRackSize = CInt(Fix(RSz))

        ' Each unit is 10 pixels, so 41 units make pnlRack 410 pixels and pnlBack 421 pixels, with
        ' the stands placed one pixel up into pnlBack's bottom edge.
        pnlRack.Height = (MaxRackSize * 10)
        pnlBack.Height = (MaxRackSize * 10) + 11
        lblStand1.Top = pnlBack.Top + pnlBack.Height - 1
        lblStand2.Top = pnlBack.Top + pnlBack.Height - 1
        btnDelete.Top = pnlOut.Top + pnlOut.Height + 1
        Dim top As Integer = 0
        Dim i As Integer = 0
        ' Numbering starts one above MaxRackSize and is decremented before use, so the scale reads
        ' MaxRackSize at the top down to 1 at the bottom.
        Dim ruNumber As Integer = MaxRackSize + 1
        ' Old scale labels are taken into an array first, since disposing removes them from
        ' pnlOut. The two stand labels and any non-label controls are kept.
        For Each oldRu As Label In pnlOut.Controls.OfType(Of Label)().Where(Function(l) l IsNot lblStand1 AndAlso l IsNot lblStand2).ToArray()
            oldRu.Font.Dispose()
            oldRu.Dispose()
        Next

        For i = 1 To MaxRackSize
            Dim lblRu As New Label
            lblRu.Left = pnlBack.Left + pnlBack.Width
            lblRu.Top = top + pnlBack.Top + 6
            ruNumber = ruNumber - 1
            lblRu.Text = ruNumber
            ' Each number label gets its own font, which is what lets the removal loop above
            ' dispose the font together with its label.
            Dim font1 As New Font("Sans Serif", 6, FontStyle.Underline)
            lblRu.Font = font1
            lblRu.Height = 10
            lblRu.Width = 20

            top = top + 10
            pnlOut.Controls.Add(lblRu)
        Next i
        ' objRack must already exist, as SetDefaults creates it, and receives the computed unit
        ' count. StartLoc and EndLoc go back to 0.
        objRack.SizeOfRack = MaxRackSize
        StartLoc = 0
        EndLoc = 0
    End Sub

    ''' <summary>
    ''' Fills objRack with the rack dimensions, the current server list and the rack names, then
    ''' stores it in the ArrRackInfo slot of the rack selected in cmbRacks.
    ''' </summary>
    Private Sub StoreRackServerInfo()
        If Not objRack Is Nothing Then
            objRack.RackUnitName = ObjRackBuilder.RackUnitName
            objRack.NoOfRacks = ObjRackBuilder.NoOfRacks
            objRack.RackHeight = ObjRackBuilder.RackHeight
            objRack.RackLength = ObjRackBuilder.RackLength
            objRack.RackWidth = ObjRackBuilder.RackWidth
            objRack.ArrServerInfo = ArrServerInRack
            objRack.IndvRackNames = RackNames
            ' cmbRacks must have a selection, and ArrRackInfo must reach that index; an index of
            ' -1 or past the end throws.
            ArrRackInfo(cmbRacks.SelectedIndex) = objRack
            ' The remaining-space calculation runs only after the selected rack's record has been
            ' stored.
            CalRemaningRackSpace()
        End If


    End Sub

End Class
