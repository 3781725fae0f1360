Imports System
Imports System.Drawing
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Windows.Forms.Form
Imports Microsoft.Win32
Imports Microsoft.Win32.Registry
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap


Partial Public Class RackBuilderForm
    Inherits System.Windows.Forms.Form


    Private Sub cmbRacks_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRacks.SelectedIndexChanged

        Try
            g = 1
            b = 1

            If cmbRacks.SelectedIndex <> -1 Then

                If ArrRackInfo(cmbRacks.SelectedIndex) Is Nothing Then 'For the first time

                    CheckFlag = 1 'Do not change here

                    Call GenrateRack()
                    OldLable = New Label
                    OldLable.Top = pnlRack.Height
                    OldLable.Left = OldLable.Left - 1

                    objRack = New RackBuilderVO
                    objRack.IndividualFlag = 1

                    ArrServerInRack = New ArrayList
                    StoreRackServerInfo()


                    If objRack.IndividualFlag = 1 Then
                        chkIndividual.Checked = True
                        chkIndividual.Enabled = True
                    Else
                        chkIndividual.Checked = False
                    End If

                    CaluculateRackSummary()
                    CaluculateRackROWSummary()

                Else

                    CheckFlag = 1 'DO NOT CHANGE
                    Call GenrateRack()
                    Dim objList As New RackBuilderVO
                    objList = CType(ArrRackInfo(cmbRacks.SelectedIndex), RackBuilderVO)
                    ArrServerInRack = objList.ArrServerInfo
                    DisplayRackServer()

                    StoreRackServerInfo()

                    CaluculateRackSummary()
                    CaluculateRackROWSummary()

                End If

                CheckFlag = 1
                If objRack.IndividualFlag = 1 Then

                    tabIndividual.Visible = True
                    tabServerSpeci.Visible = False
                Else
                    tabIndividual.Visible = False
                    tabServerSpeci.Visible = True
                End If
                CheckFlag = 0
                btnAddToLib.Enabled = False
                btnDelFromLib.Enabled = False
                tabControlList.SelectedIndex = 0

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    Private Sub DisplayRackSummary()

        txtTotHeatLoad.Text = "0"
        txtTotFlowRate.Text = "0"

        For RackCount As Integer = 0 To (ArrRackInfo.Count - 1)

            If Not ArrRackInfo(RackCount) Is Nothing Then
                Dim objrack As New RackBuilderVO
                objrack = CType(ArrRackInfo(RackCount), RackBuilderVO)
                Dim TempArrInfo As ArrayList
                TempArrInfo = objrack.ArrServerInfo
                Dim ServerCount As Integer
                Dim objserver As New ServerVO
                If SetDefaultFlag = 0 Then

                    If objrack.IndividualFlag = 0 Then
                        For ServerCount = 0 To (TempArrInfo.Count - 1)

                            objserver = TempArrInfo(ServerCount)
                            Dim Temp As Double

                            Temp = returntoWatt(objserver.HeatLoad, objserver.HeatLoadUnit)
                            txtTotHeatLoad.Text = CDbl(txtTotHeatLoad.Text) + Temp

                            Temp = returnFlowtoSi(objserver.FlowRate, objserver.FlowRateUnit)
                            txtTotFlowRate.Text = CDbl(txtTotFlowRate.Text) + Temp

                        Next

                    Else

                        cmbTotFlowRateUnit.SelectedIndex = 1
                        cmbTotHeatLoadUnit.SelectedIndex = 1
                        Dim Temp As Double
                        Temp = returntoWatt(objrack.HeatLoad, objrack.HeatLoadUnit)
                        txtTotHeatLoad.Text = CDbl(txtTotHeatLoad.Text) + Temp

                        Temp = returnFlowtoSi(objrack.FlowRate, objrack.FlowRateUnit)
                        txtTotFlowRate.Text = CDbl(txtTotFlowRate.Text) + Temp

                    End If

                Else

                    txtTotHeatLoad.Text = "0"
                    txtTotFlowRate.Text = "0"
                    txtTotNoOfServers.Text = "0"

                    For i As Integer = 0 To objrack.NoOfRacks - 1

                        txtTotHeatLoad.Text = CDbl(txtTotHeatLoad.Text) + objrack.HeatLoad

                        txtTotFlowRate.Text = CDbl(txtTotFlowRate.Text) + objrack.FlowRate

                    Next

                    TotFlowIndex = 1
                    TotHeatIndex = 1
                    cmbTotFlowRateUnit.SelectedIndex = 1
                    cmbTotHeatLoadUnit.SelectedIndex = 1

                    Exit Sub

                End If

            End If
        Next

        cmbTotHeatLoadUnit.SelectedIndex = cpUnit
        cmbTotFlowRateUnit.SelectedIndex = frUnit

    End Sub
    '
    'Function returns the path to which the
    'application should have write access.

    Public Function findDir() As String

        findDir = getUserWorkingDir()

    End Function

    'Function finds the registry entry for saving the
    'last accessed directory for the user.
    'Common to all instances of the application.
    'Added to enable CoolSIM work without admin
    'privileges on Windows 2000
    '
    Public Function getUserWorkingDir() As String
        Dim sKey As RegistryKey
        Dim sVal As String
        'Get the application user Working directory
        '
        'Try CURRENT_USER First.
        sKey = CurrentUser.OpenSubKey("SOFTWARE\" + getCompany() + "\" + getAppName(), False)
        If (sKey Is Nothing) Then
            'Previous instance of the app run
            'with admin rights. So..
            sKey = LocalMachine.OpenSubKey("SOFTWARE\" + getCompany() + "\" + getAppName(), False)
        End If
        If (Not sKey Is Nothing) Then
            'Key Existed.
            'key found
            sVal = CStr(sKey.GetValue("WorkingDir"))
            sKey.Close()
        Else
            sVal = ""
        End If


        'path for a user
        If (Directory.Exists(sVal)) Then
            getUserWorkingDir = sVal
        Else
            'Directory doesnt exists.. Use Personal work path

            'Directory Might have been deleted for the user. Inspite of it is created from the system code.
            Dim sysDir As String
            Dim testDir As String
            Dim arr As String()
            Dim i As Integer

            sysDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

            arr = Directory.GetLogicalDrives()
            For i = 0 To arr.Length - 1
                testDir = arr(i) + sysDir
                If (Directory.Exists(testDir)) Then
                    'CoolSimlib Lib Found. But this in not where it is to be written.
                    'Likely to happen in domain computers while they shift drives by policy.
                    'So we just need a drive.
                    testDir = testDir + "\" + Environment.UserName
                    'done here Get Out.
                    Exit For
                End If
            Next
            getUserWorkingDir = AppDirModule.AppDir

        End If
    End Function

    '
    'Function gets file version
    '
    Public Function getVersionString() As String
        Dim fvi As FileVersionInfo
        fvi = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        getVersionString = fvi.ProductVersion
    End Function

    '
    ' Function gets Product Name from Assemply file properties
    '
    Public Function getAppName() As String
        Dim fvi As FileVersionInfo
        fvi = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        getAppName = fvi.ProductName
    End Function

    '
    ' Function gets Copany Name from Assemply file properties
    '
    Public Function getCompany() As String
        Dim fvi As FileVersionInfo
        fvi = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        getCompany = fvi.CompanyName
    End Function

    Public Function createDir(ByVal temp As String) As Boolean
        If (Directory.Exists(temp)) Then
            Return True
        End If
        Directory.CreateDirectory(temp)
        Return True
    End Function


    Public Function SaveAsLib(ByRef TempObjServer As ServerVO, ByVal UpdateFlag As Integer) As Integer

        path_lib = ""
        libstr = ""
        path_lib = (findDir())


        Dim libfile As FileStream
        Dim ErrorFlag As Integer = 0


        createDir(getUserWorkingDir() & "\CoolSim_Files\User_Lib\Server_Lib")
        libstr = getUserWorkingDir() & "\CoolSim_Files\User_Lib\Server_Lib\" & TempObjServer.Model & ".def"

        'Code to change the decimal separator to '.' 

        Dim ci As New System.Globalization.NumberFormatInfo
        ci.NumberDecimalSeparator = "."

        'Code for overwriting library file

        If UpdateFlag = 0 Then
            If (System.IO.File.Exists(libstr) = True) Then
                MsgBox("""" & TempObjServer.Model & """" & " Component exists in the Database, Please specify a different name for the Component.", MsgBoxStyle.Critical, "CoolSim - Database")
                ErrorFlag = 1
                Return ErrorFlag
            End If
        End If

        If UpdateFlag = 1 Then
            System.IO.File.Delete(libstr & TempObjServer.Model & ".def")
        End If

        libfile = New FileStream(libstr, FileMode.Create)
        Dim libstrm As New StreamWriter(libfile)


        libstrm.WriteLine("**********************************************************************")
        libstrm.WriteLine("******************** CoolSim 3.1.0 Version ***************************")
        libstrm.WriteLine("******************* Copyright:Northwind Labs Ltd.*********************")
        libstrm.WriteLine("**********************************************************************")
        libstrm.WriteLine("*******This File is software generated, so do not edit this file******")
        libstrm.WriteLine("**********************************************************************")
        libstrm.WriteLine("*************************LIBRARY for SERVER***************************")
        libstrm.WriteLine("**********************************************************************")
        libstrm.WriteLine(TempObjServer.Make)
        libstrm.WriteLine(TempObjServer.Model)
        libstrm.WriteLine(TempObjServer.Size)

        libstrm.WriteLine(TempObjServer.ThermalSpec)

        'Code to change the decimal separator to '.' 

        libstrm.WriteLine(Convert.ToString(TempObjServer.HeatLoad, ci))
        libstrm.WriteLine(TempObjServer.HeatLoadUnit)
        libstrm.WriteLine(Convert.ToString(TempObjServer.HeatLoad, ci))
        libstrm.WriteLine("0")
        libstrm.WriteLine(Convert.ToString(TempObjServer.TempRise, ci))
        libstrm.WriteLine(TempObjServer.TempRiseUnit)
        libstrm.WriteLine(Convert.ToString(TempObjServer.FlowRate, ci))
        libstrm.WriteLine(TempObjServer.FlowRateUnit)
        libstrm.Close()
        libfile.Close()
        libfile.Dispose()

        Return ErrorFlag

    End Function

    Private Sub btnAddToLib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddToLib.Click

        Try
            Dim ErrorFlag As Integer
            ErrorFlag = ValidateServerInput()
            If ErrorFlag = 0 Then

                Dim objServer As New ServerVO
                objServer.Make = CStr(cmbMake.SelectedItem)
                objServer.Model = txtServerName.Text
                objServer.Size = CInt(txtServerSize.Text)
                objServer.ThermalSpec = cmbSpec.SelectedIndex


                objServer.HeatLoad = returntoWatt(CDbl(txtHeatLoad.Text), cmbHeatUnit.SelectedIndex) 'Pls Note returntoWatt is a function name and not a varible name
                objServer.HeatLoadUnit = 1
                objServer.HeatLoadUnit = cmbHeatUnit.SelectedIndex
                objServer.HeatLoad = CDbl(txtHeatLoad.Text)

                objServer.TempRise = returntoKelvin(CDbl(txtTempRise.Text), cmbTempRiseUnit.SelectedIndex)
                objServer.TempRiseUnit = 1
                'pushing values change for SI unit as internal unit is SI 
                objServer.TempRiseUnit = cmbTempRiseUnit.SelectedIndex
                objServer.TempRise = CDbl(txtTempRise.Text)

                objServer.FlowRate = returnFlowtoSi(CDbl(txtFlowRate.Text), cmbFlowRateUnit.SelectedIndex)
                objServer.FlowRateUnit = 1
                'pushing values change for SI unit as internal unit is SI 
                objServer.FlowRateUnit = cmbFlowRateUnit.SelectedIndex
                objServer.FlowRate = CDbl(txtFlowRate.Text)
                objServer.DeratedPerc = 100

                Dim tmpDbl As Double

                tmpDbl = CalDeratedLoad(0, objServer.HeatLoad)
                objServer.DeratedHeatLoad = tmpDbl

                Dim result As Integer

                result = SaveAsLib(objServer, 0)

                If result = 0 Then
                    'Save Server as new Server record in a seperate file
                    ArrServerFromLib.Clear()

                    path_lib = findDir()
                    libstr = getUserWorkingDir() & "\CoolSim_Files\User_Lib\Server_Lib"

                    cmbMake.SelectedIndex = -1
                    FillServerList(libstr)
                    cmbMake.SelectedIndex = 0

                    MsgBox("Server added to the library", MsgBoxStyle.Information, "CoolSim")

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public Function ValidateServerInput() As Integer
        Dim ErrorFlag As Integer = 0
        If txtServerName.Text = "" Then

            MsgBox("Please enter proper server name", MsgBoxStyle.Critical, "CoolSim")
            txtServerName.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        ElseIf txtServerSize.Text = "" Then

            MsgBox("Please enter proper server Size ", MsgBoxStyle.Critical, "CoolSim")
            txtServerSize.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        ElseIf CInt(txtServerSize.Text) <= 0 Then

            MsgBox("Server size canot be less than or equal to 0", MsgBoxStyle.Critical, "CoolSim")
            txtServerSize.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        ElseIf txtHeatLoad.Text = "" OrElse CDbl(txtHeatLoad.Text) = 0 Then

            MsgBox("Please enter proper HeatLoad ", MsgBoxStyle.Critical, "CoolSim")
            txtHeatLoad.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        ElseIf CDbl(txtHeatLoad.Text) <= 0 Then

            MsgBox("Heat Load canot be less than or equal to 0", MsgBoxStyle.Critical, "CoolSim")
            txtHeatLoad.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        ElseIf txtFlowRate.Text = "" OrElse CDbl(txtFlowRate.Text) = 0 Then

            MsgBox("Please enter proper FlowRate ", MsgBoxStyle.Critical, "CoolSim")
            txtFlowRate.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        ElseIf CDbl(txtFlowRate.Text) <= 0 Then

            MsgBox("Flow rate canot be less than or equal to 0", MsgBoxStyle.Critical, "CoolSim")
            txtFlowRate.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        ElseIf txtTempRise.Text = "" OrElse CDbl(txtTempRise.Text) = 0 Then

            MsgBox("Please enter proper Temprature Rise ", MsgBoxStyle.Critical, "CoolSim")
            txtTempRise.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        ElseIf CDbl(txtTempRise.Text) <= 0 Then

            MsgBox("Temperature rise canot be less than or equal to 0", MsgBoxStyle.Critical, "CoolSim")
            txtTempRise.Focus()
            ErrorFlag = 1

            ValidateServerInput = ErrorFlag
            Exit Function

        Else

            ValidateServerInput = ErrorFlag
        End If

    End Function

    Private Sub RackBuilderForm_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        Try
            If e.Data.GetDataPresent("System.Windows.Forms.Label") Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub RackBuilderForm_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Try
            Dim lblItem As Label
            Dim i As Integer
            lblItem = New Label
            lblItem = CType(e.Data.GetData("System.Windows.Forms.Label"), Label) 'This extracts the text from the drag object.
            Dim CapacityFlag As Integer = 0

            Dim p As New System.Drawing.Point(0, 0)
            p.X = e.X
            p.Y = e.Y
            p = Me.PointToClient(p)

            If p.X > pnlOut.Left And p.X < (pnlOut.Left + pnlOut.Width) Then
                If p.Y < (pnlOut.Top + pnlOut.Height) And p.Y > pnlOut.Top Then

                    If lblItem.Parent.Name = "pnlServers" Then

                        lblItem.Height = 10
                        lblItem.Width = lblItem.Width
                        Dim font1 As System.Drawing.Font
                        font1 = New System.Drawing.Font("Tahoma", 6.5, FontStyle.Regular)
                        lblItem.Font = font1
                        lblItem.Left = OldLable.Left

                        Dim CloneName As String 'for clone of items in tree
                        CloneName = lblItem.Name
                        lblItem.Name = lblItem.Name & "_" & x.ToString

                        toolTip1.SetToolTip(lblItem, lblItem.Text)
                        lblItem.FlatStyle = FlatStyle.Flat
                        lblItem.BackColor = Color.PaleGreen

                        For i = 0 To ArrServerFromLib.Count - 1
                            Dim objListServer As New ServerVO
                            Dim objServerFromLib As New ServerVO
                            objServerFromLib = ArrServerFromLib.Item(i)
                            'things blank gap & server becoz we need server object multiple times to keep tracrt

                            If objServerFromLib.Model = CloneName Then

                                'Earlier it was picking server name from texbox, changed it to pass server name which is in server object.

                                objListServer.Name = lblItem.Name

                                objListServer.StartLocation = StartLoc

                                Dim ServerSize As Integer = objServerFromLib.Size

                                CapacityFlag = CheckCapacity(ServerSize)

                                If CapacityFlag = 1 Then
                                    lblItem.Dispose()
                                    Exit Sub
                                Else
                                    objListServer.EndLocation = EndLoc + ServerSize
                                    StartLoc = objListServer.EndLocation
                                    EndLoc = objListServer.EndLocation
                                End If


                                objListServer.Make = objServerFromLib.Make
                                objListServer.Model = objServerFromLib.Model
                                objListServer.Size = objServerFromLib.Size
                                objListServer.TempRise = objServerFromLib.TempRise
                                objListServer.TempRiseUnit = objServerFromLib.TempRiseUnit
                                objListServer.ThermalSpec = objServerFromLib.ThermalSpec

                                objListServer.y1 = objListServer.StartLocation * Usize
                                objListServer.y2 = objListServer.EndLocation * Usize
                                objListServer.Type = "Server"

                                Dim tempHeatLoad As Double
                                Dim tempFlowRate As Double
                                'This is sent from function returntoWatt

                                tempHeatLoad = returntoWatt(objServerFromLib.HeatLoad, objServerFromLib.HeatLoadUnit) 'what ever unit it is send it to convert into Watt which is SI unit

                                tempFlowRate = returnFlowtoSi(objServerFromLib.FlowRate, objServerFromLib.FlowRateUnit)
                                'send it to convert it into m3 ps which is si unit initially assuming we get cfs as default unit in gui
                                'finally this function return FLow in si unit

                                Dim tempDerHeatLoad As Double

                                tempDerHeatLoad = returntoWatt(objServerFromLib.DeratedHeatLoad, objServerFromLib.HeatLoadUnit)
                                objListServer.DeratedHeatLoad = tempDerHeatLoad
                                objListServer.DeratedPerc = objServerFromLib.DeratedPerc

                                objListServer.FlowRate = tempFlowRate
                                objListServer.FlowRateUnit = 1 ' This is set to 1(m3/s) internally we will be working in si unit only
                                objListServer.FlowRate = objServerFromLib.FlowRate
                                objListServer.FlowRateUnit = objServerFromLib.FlowRateUnit
                                'this is put here  to save the orginal string in unit (Passing vlaue from object created we will))

                                'Pls note HeatLoad received from Server objectand is in orginal unit that is in KW.
                                'NOW obj.Heataload contains the si unit for internal calculation and GUI unit is represnted by OBJ.heatloadunit(ruturnType of orginal unit)
                                'pushing values in list object after converting them into si unit
                                objListServer.HeatLoad = tempHeatLoad
                                objListServer.HeatLoadUnit = 1
                                objListServer.HeatLoad = objServerFromLib.HeatLoad
                                objListServer.DeratedHeatLoad = objServerFromLib.HeatLoad
                                objListServer.DeratedPerc = 100 'Since the defult value in server detail window
                                objListServer.HeatLoadUnit = objServerFromLib.HeatLoadUnit
                                'this is put here  to save the orginal string in unit (Passing vlaue from object created we will)

                                'Above code is written as we know in this function orginal unit (BLUE) needs to be known for displaying ant thing in rack summary

                                'Copied to HeatLoad Calculation for summary
                                HeatIndex = cmbTotHeatLoadUnit.SelectedIndex
                                FlowIndex = cmbTotFlowRateUnit.SelectedIndex

                                Dim objServer As New ServerVO

                                Dim tTotSize As Integer
                                tTotSize = TotSize(cmbRacks.SelectedIndex)
                                tTotSize = tTotSize + ServerSize
                                TotSize(cmbRacks.SelectedIndex) = tTotSize

                                lblItem.Height = ServerSize * 10
                                lblItem.Top = OldLable.Top - lblItem.Height
                                AddHandler lblItem.MouseUp, AddressOf Label_Mouseup
                                AddHandler lblItem.MouseClick, AddressOf Label_MouseClick
                                AddHandler lblItem.KeyDown, AddressOf Label_KeyDown
                                OldLable = lblItem
                                pnlRack.Controls.Add(lblItem)
                                pnlRack.ResumeLayout()
                                pnlRack.Refresh()
                                x = x + 1


                                'to avoid duplicate entries in list following code is checked
                                If ArrServerInRack.Count > 0 Then

                                    Dim objDash As New ServerVO
                                    objDash = ArrServerInRack(ArrServerInRack.Count - 1)

                                    If objDash.LastBlockFlag = 0 Then
                                        ArrServerInRack.Add(objListServer)
                                    Else

                                        ArrServerInRack.Remove(objDash)
                                        ArrServerInRack.Add(objListServer)

                                    End If
                                Else
                                    ArrServerInRack.Add(objListServer)
                                End If
                                Exit For

                            End If
                        Next

                        'calculate remaning space
                        CalRemaningRackSpace()
                        pnlServers.Refresh()

                        CaluculateRackSummary()
                        CaluculateRackROWSummary()
                        pnlServers.ResumeLayout()
                        'for when creating rack equalte to sever size in idv

                        If chkIndividual.Checked = True Then
                            tabIndividual.Visible = False
                            tabServerSpeci.Visible = True

                            tabServerSpeci.Enabled = False

                            ClearAll()
                        End If


                    End If
                    If lblItem.Parent.Name = "pnlBlank" Then

                        Dim LocalArrServerList As New ServerVO
                        lblItem.Name = lblItem.Name.Substring(0, lblItem.Name.Length - 1)
                        Dim ServerSize As Integer = CInt(lblItem.Name)

                        CapacityFlag = CheckCapacity(ServerSize)

                        If CapacityFlag = 1 Then
                            lblItem.Dispose()
                            Exit Sub
                        End If

                        lblItem.BackColor = Color.Pink

                        lblItem.Name = "Blank_" & b.ToString
                        lblItem.BorderStyle = BorderStyle.FixedSingle

                        lblItem.Text = "Blank"

                        toolTip1.SetToolTip(lblItem, lblItem.Text)

                        lblItem.Height = 10 * ServerSize
                        lblItem.Width = lblItem.Width
                        Dim font1 As System.Drawing.Font
                        font1 = New System.Drawing.Font("Tahoma", 6.5, FontStyle.Regular)


                        lblItem.Font = font1
                        lblItem.TextAlign = ContentAlignment.MiddleCenter
                        lblItem.Top = OldLable.Top - lblItem.Height
                        lblItem.Left = OldLable.Left
                        b = b + 1

                        Dim tTotSize As Integer
                        tTotSize = TotSize(cmbRacks.SelectedIndex)
                        tTotSize = tTotSize + ServerSize
                        TotSize(cmbRacks.SelectedIndex) = tTotSize

                        AddHandler lblItem.MouseUp, AddressOf Label_Mouseup
                        AddHandler lblItem.MouseClick, AddressOf Label_MouseClick
                        AddHandler lblItem.KeyDown, AddressOf Label_KeyDown

                        OldLable = lblItem
                        pnlRack.Controls.Add(lblItem)
                        x = x + 1

                        'Add Code to store Server detail in the rack in the Label

                        'Added Calculation For Remaning rack position Blank count and Gap count
                        'Added Start Loc and End Loc Blank object

                        LocalArrServerList.Model = lblItem.Name
                        LocalArrServerList.Type = "Blank"
                        LocalArrServerList.StartLocation = StartLoc
                        LocalArrServerList.EndLocation = EndLoc + ServerSize

                        StartLoc = LocalArrServerList.EndLocation
                        EndLoc = LocalArrServerList.EndLocation

                        LocalArrServerList.FlowRate = 0
                        LocalArrServerList.FlowRateUnit = 0
                        LocalArrServerList.HeatLoad = 0
                        LocalArrServerList.HeatLoadUnit = 0
                        LocalArrServerList.Name = lblItem.Name
                        LocalArrServerList.Size = ServerSize
                        LocalArrServerList.TempRise = 0
                        LocalArrServerList.TempRiseUnit = 0

                        LocalArrServerList.y1 = LocalArrServerList.StartLocation * Usize
                        LocalArrServerList.y2 = LocalArrServerList.EndLocation * Usize

                        'to avoid duplicate entries in list following code is checked
                        If ArrServerInRack.Count > 0 Then

                            Dim objDash As New ServerVO
                            objDash = ArrServerInRack(ArrServerInRack.Count - 1)

                            If objDash.LastBlockFlag = 0 Then
                                ArrServerInRack.Add(LocalArrServerList)
                            Else

                                ArrServerInRack.Remove(objDash)
                                ArrServerInRack.Add(LocalArrServerList)

                            End If
                        Else
                            ArrServerInRack.Add(LocalArrServerList)
                        End If

                    End If

                    'Added gap in blank after blank

                    If lblItem.Parent.Name = "pnlGap" Then

                        Dim LocalArrServerList As New ServerVO

                        lblItem.Name = lblItem.Name.Substring(0, lblItem.Name.Length - 1)
                        Dim ServerSize As Integer = CInt(lblItem.Name)

                        CapacityFlag = CheckCapacity(ServerSize)
                        If CapacityFlag = 1 Then
                            e.Effect = DragDropEffects.None
                            lblItem.Dispose()
                            Exit Sub
                        End If

                        lblItem.BackColor = Color.LightYellow

                        lblItem.Name = "Gap_" & g.ToString
                        lblItem.BorderStyle = BorderStyle.FixedSingle


                        lblItem.Text = "Gap"

                        toolTip1.SetToolTip(lblItem, lblItem.Text)

                        lblItem.Height = 10 * ServerSize
                        lblItem.Width = lblItem.Width
                        Dim font1 As System.Drawing.Font
                        font1 = New System.Drawing.Font("Tahoma", 6.5, FontStyle.Regular)


                        lblItem.Font = font1
                        lblItem.TextAlign = ContentAlignment.MiddleCenter
                        lblItem.Top = OldLable.Top - lblItem.Height
                        lblItem.Left = OldLable.Left
                        g = g + 1

                        Dim tTotSize As Integer
                        tTotSize = TotSize(cmbRacks.SelectedIndex)
                        tTotSize = tTotSize + ServerSize
                        TotSize(cmbRacks.SelectedIndex) = tTotSize

                        AddHandler lblItem.MouseUp, AddressOf Label_Mouseup
                        AddHandler lblItem.MouseClick, AddressOf Label_MouseClick
                        AddHandler lblItem.KeyDown, AddressOf Label_KeyDown
                        OldLable = lblItem
                        pnlRack.Controls.Add(lblItem)
                        x = x + 1

                        'Add Code to store Server detail in the rack in the Label

                        'Added Calculation For Remaning rack position Blank count and Gap count
                        'Added Start Loc and End Loc Blank object

                        LocalArrServerList.Model = lblItem.Name
                        LocalArrServerList.Type = "Gap"
                        LocalArrServerList.StartLocation = StartLoc
                        LocalArrServerList.EndLocation = EndLoc + ServerSize

                        StartLoc = LocalArrServerList.EndLocation
                        EndLoc = LocalArrServerList.EndLocation

                        LocalArrServerList.FlowRate = 0
                        LocalArrServerList.FlowRateUnit = 0
                        LocalArrServerList.HeatLoad = 0
                        LocalArrServerList.HeatLoadUnit = 0
                        LocalArrServerList.Name = lblItem.Name
                        LocalArrServerList.Size = ServerSize
                        LocalArrServerList.TempRise = 0
                        LocalArrServerList.TempRiseUnit = 0

                        LocalArrServerList.y1 = LocalArrServerList.StartLocation * Usize
                        LocalArrServerList.y2 = LocalArrServerList.EndLocation * Usize

                        If ArrServerInRack.Count > 0 Then

                            Dim objDash As New ServerVO
                            objDash = ArrServerInRack(ArrServerInRack.Count - 1)

                            If objDash.LastBlockFlag = 0 Then
                                ArrServerInRack.Add(LocalArrServerList)
                            Else

                                ArrServerInRack.Remove(objDash)
                                ArrServerInRack.Add(LocalArrServerList)

                            End If
                        Else
                            ArrServerInRack.Add(LocalArrServerList)
                        End If

                    End If
                    'ends here

                    e.Effect = DragDropEffects.None

                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function CheckCapacity(ByVal Size As Integer) As Integer
        Dim CapacityFlag As Integer = 0

        If TotSize.Count > 0 Then
            Dim tTotSize As Integer
            tTotSize = TotSize(cmbRacks.SelectedIndex)
            tTotSize = tTotSize + Size

            If tTotSize > MaxRackSize Then
                CapacityFlag = 1

                Application.DoEvents()

                MsgBox("Out of Rack capacity", MsgBoxStyle.Critical, "CoolSim")
            End If
        End If
        Return CapacityFlag
    End Function

End Class
