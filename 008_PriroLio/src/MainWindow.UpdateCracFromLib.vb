' Loads a cooling unit definition from a line-based .def library file into the CRAC editing
' controls and into the current crackObject entry. updateCRACFromLib picks the library folder from
' the type string and the floor option, then reads the file strictly in sequence: header, version,
' flow settings, dimensions, diffuser list, airflow and capacity control, temperatures, the
' performance curve, inlet and outlet openings, colour and capability flags. Each field's position
' depends on every line before it, so the version decides which optional lines exist and every
' read must stay in step. Temperatures are moved into the unit held in tmUnit, and DataAire units
' have length/width and x/z swapped. A missing file turns the current unit into a user-defined
' "New" one.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing
Imports System
Imports System.ComponentModel

Imports System.Xml.XPath

Imports PriroLio.GraphicObjects.GraphicObject

Imports Welvoro.CoolSim
Imports Welvoro.CoolSim.Document
Imports PriroLio.GraphicObjects
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Writes into form controls, into crackObject(Crac_id) and into shared arrays such as data1
    ''' and inlet_offx; nothing is returned. Crac_id must already point at the entry being edited,
    ''' and tmUnit must hold the unit index used for display.
    ''' </summary>
    Public Sub updateCRACFromLib(ByVal name As String, ByVal type As String)

        Dim frm As System.Globalization.NumberFormatInfo = New System.Globalization.NumberFormatInfo
        frm.NumberDecimalSeparator = "."

        Dim i, j, k As Integer
        Dim i1, i3, j1 As Integer
        Dim cVersion As String
        Dim newVersion As Double
        ' The base folder from findDir is passed to createDir before any library path is built
        ' from it.
        Dim dirct As String = findDir()
        createDir(dirct)
        Dim ccDir As String
        ' Liebert has two folders chosen by the floor option, Liebert for raised floor and
        ' TopFlow_Liebert for non-raised; APC, DataAire and User Defined ignore it. Any other type
        ' leaves ccDir as Nothing, Directory.Exists then returns False, and the method only
        ' restores the selection.
        If raisedFloor.Checked Then
            If type = "Liebert" Then
                ccDir = dirct & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\Liebert\"
            End If
        End If

        If nonRaisedFloor.Checked Then
            If type = "Liebert" Then
                ccDir = dirct & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\TopFlow_Liebert\"
            End If
        End If


        If type = "APC" Then
            ccDir = dirct & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\APC\"
        End If

        If type = "DataAire" Then
            ccDir = dirct & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\DataAire\"
        End If
        If type = "User Defined" Then
            ccDir = getUserWorkingDir() + "\CoolSim_Files\User_Lib\CRAC_Lib\"
        End If

        ' The selected design-surface object is held and deselected while the fields are filled,
        ' then put back at the end.
        Dim tempSelectedObj As PriroLio.GraphicObjects.GraphicObject = DesignSurface1.SelectedObject
        DesignSurface1.SelectedObject = Nothing

        ' If the folder is missing nothing is loaded and no message is shown; the not-found
        ' message below applies only when the folder exists but the .def file does not.
        If Directory.Exists(ccDir) Then

            Dim ccName As String = ccDir & "\" & name & ".def"
            If File.Exists(ccName) Then

                Using textRead As StreamReader = New StreamReader(ccName)

                ' The first eight lines are a header this loader does not use; the ninth holds the
                ' format version.
                textRead.ReadLine()
                textRead.ReadLine()
                textRead.ReadLine()
                textRead.ReadLine()
                textRead.ReadLine()
                textRead.ReadLine()
                textRead.ReadLine()
                textRead.ReadLine()

                cVersion = textRead.ReadLine 'Read the Version of the library crac

                'Assign newVersion variable as per the version
                ' upgraded these version !!
                If (cVersion <> "1.006" And cVersion <> "1.0052" And cVersion <> "1.1") Then
                    ' Any version text other than the three recognised ones is treated as 1.005,
                    ' which has no extra line after the version. A recognised version therefore
                    ' consumes three lines before the flow settings and an unrecognised one two.
                    newVersion = 1.005
                Else
                    If cVersion <> "1.006" Then
                        ' Versions are compared as exact text, so "1.10" or "1.0060" take the
                        ' 1.005 path. 1.1 and 1.0052 share this branch; like 1.006, both skip one
                        ' extra line after the version.
                        newVersion = If(cVersion = "1.1", 1.1, 1.0052)
                        textRead.ReadLine()
                    Else
                        newVersion = 1.006
                        textRead.ReadLine()
                    End If


                End If


                'New added: from file format 1.0060 to 1.1

                textRead.ReadLine()
                ' These two lines are skipped for every version.
                textRead.ReadLine()

                'file format of 1.1

                If newVersion = 1.1 Then

                    ' Only 1.1 files store flow settings. Both floor branches read exactly two
                    ' lines so later reads stay aligned, and whatever direction is read, the
                    ' object's own Frontflowdir is set to "+X".
                    If raisedFloor.Checked Then

                        CracFLowType.SelectedIndex = CInt(textRead.ReadLine()) 'double cooling flow type

                        editfrontflowdir.SelectedItem = textRead.ReadLine  'front flow dir
                        crackObject(Crac_id).Frontflowdir = "+X"

                    Else

                        ' A stored baffle type of 1 selects the first baffle location; any other
                        ' value selects the second.
                        Dim temp_dtype As Integer = CInt(textRead.ReadLine()) 'baffle flow type
                        If temp_dtype = 1 Then
                            cmbBaffleLocForNonRaised.SelectedIndex = 0 ' baffleLocation
                            editfrontflowdir.SelectedItem = textRead.ReadLine  'front flow dir
                            crackObject(Crac_id).Frontflowdir = "+X"
                        Else
                            cmbBaffleLocForNonRaised.SelectedIndex = 1 ' baffleLocation
                            editfrontflowdir.SelectedItem = textRead.ReadLine  'front flow dir
                            crackObject(Crac_id).Frontflowdir = "+X"
                        End If

                    End If
                Else

                    ' Older files carry no flow lines, so defaults are applied without reading:
                    ' raised floor gets flow type 0, non-raised gets combo index 1 with the
                    ' object's FlowType set to 2.
                    If raisedFloor.Checked Then

                        CracFLowType.SelectedIndex = 0

                        editfrontflowdir.SelectedItem = "+X" 'front flow dir
                        crackObject(Crac_id).Frontflowdir = "+X"

                    Else
                        cmbNonRaiseCracFlowType.SelectedIndex = 1
                        crackObject(Crac_id).FlowType = 2
                        editfrontflowdir.SelectedItem = "+X" 'front flow dir
                        crackObject(Crac_id).Frontflowdir = "+X"


                    End If
                End If


                ' These unit lines are skipped; the unit indexes actually used come after the
                ' three dimensions and two further skipped lines.
                textRead.ReadLine() 'Height Units
                textRead.ReadLine() 'Width Units


                ' Values are parsed with the "." format and stored as control text; the DataAire
                ' block below reads them back with CDbl.
                editCrackLenInput.Text = Convert.ToDouble(textRead.ReadLine(), frm)   'CRAC Length 
                editCrackWidInput.Text = Convert.ToDouble(textRead.ReadLine(), frm)   'CRAC Width 
                editCrackHghInput.Text = Convert.ToDouble(textRead.ReadLine(), frm)   'CRAC Height 


                textRead.ReadLine()
                textRead.ReadLine()

                ' Indexes are taken from the file unchecked; one outside the combo's item range
                ' makes the SelectedIndex assignment throw.
                editCracklenUnit.SelectedIndex = CInt(textRead.ReadLine()) 'CRAC Length Unit
                editCrackWidUnit.SelectedIndex = CInt(textRead.ReadLine()) 'CRAC Width Unit
                editCrackHghUnit.SelectedIndex = CInt(textRead.ReadLine()) 'CRAC Height Unit
                editCrackStatus.SelectedIndex = CInt(textRead.ReadLine()) 'CRAC Status 

                ' For DataAire, length and width trade places together with their units. Example:
                ' length 2.5 in unit 0 and width 1.2 in unit 1 end up as length 1.2 in unit 1 and
                ' width 2.5 in unit 0.
                If type = "DataAire" Then

                    Dim len As Double = CDbl(editCrackLenInput.Text)
                    Dim lenu As Integer = editCracklenUnit.SelectedIndex
                    Dim wid As Double = CDbl(editCrackWidInput.Text)
                    Dim widu As Integer = editCrackWidUnit.SelectedIndex

                    editCracklenUnit.SelectedIndex = widu
                    editCrackLenInput.Text = wid

                    editCrackWidUnit.SelectedIndex = lenu
                    editCrackWidInput.Text = len

                End If

                ' The diffuser block must be consumed to keep later reads aligned: a check state
                ' of 1 or 2 makes Checked true, and then a count, that many curve names and a
                ' selected name follow. Example: state 1 with count 2 consumes four more lines.
                editVaneCheck.CheckState = CInt(textRead.ReadLine()) 'diffuser from 1.0052
                If editVaneCheck.Checked = True Then
                    editVaneCurveFlow.Items.Clear()
                    Dim vaneCurveCount As Integer = CInt(textRead.ReadLine())

                    For p As Integer = 0 To vaneCurveCount - 1
                        editVaneCurveFlow.Items.Add(textRead.ReadLine())

                    Next
                    editVaneCurveFlow.SelectedItem = textRead.ReadLine()

                End If

                ' Whatever the file held, the diffuser ends unchecked with an empty list; the
                ' block above only advances the reader.
                editVaneCheck.Checked = False
                editVaneCurveFlow.Items.Clear()
                editCrackairflowInput.Text = Convert.ToDouble(textRead.ReadLine(), frm) 'Cracairflow Rate
                editCrackairflowUnit.SelectedIndex = CInt(textRead.ReadLine()) 'Cracairflow Rate unit

                editCrackCCspec.SelectedIndex = CInt(textRead.ReadLine()) 'Capacity Control
                '  Assign the capacity control value to variable of connection object
                Select Case editCrackCCspec.SelectedIndex
                    ' Capacity control index 0 to 3 is copied into heattype.met; any other index,
                    ' such as -1, leaves met as it was.
                    Case 0
                        crackObject(Crac_id).heattype.met = 0
                    Case 1
                        crackObject(Crac_id).heattype.met = 1
                    Case 2
                        crackObject(Crac_id).heattype.met = 2
                    Case 3
                        crackObject(Crac_id).heattype.met = 3
                End Select

                '--------- This is the part of heat removal type
                editCrackHeatRejecInput.Text = Convert.ToDouble(textRead.ReadLine(), frm) 'heat rejection
                editCrackHeatRejecUnit.SelectedIndex = CInt(textRead.ReadLine()) 'heat rejection unit

                editCrackTempDropInput.Text = Convert.ToDouble(textRead.ReadLine(), frm) 'temperature change
                editCrackTempDropUnit.SelectedIndex = CInt(textRead.ReadLine()) 'temperature change unit

                ' Saving it to mks unit and retriving

                editCrackTempDropInput.Text = returntempusingUnit(returntoKelvin(CDbl(editCrackTempDropInput.Text), editCrackTempDropUnit.SelectedIndex), tmUnit)
                ' The drop goes through kelvin with the difference pair and is shown in tmUnit;
                ' the unit index is set afterwards so the text and the unit agree.
                editCrackTempDropUnit.SelectedIndex = tmUnit

                editCrackSupTempInput.Text = Convert.ToDouble(textRead.ReadLine(), frm) 'supply temp
                editCrackSupTempUnit.SelectedIndex = CInt(textRead.ReadLine()) 'supply temp unit

                ' Absolute temperatures use the returntokelvinAbsolute/returntempusingUnitAbsolute pair, while
                ' temperature drops use returntoKelvin/returntempusingUnit. Keep each value on its
                ' own pair.
                editCrackSupTempInput.Text = returntempusingUnitAbsolute(returntokelvinAbsolute(CDbl(editCrackSupTempInput.Text), editCrackSupTempUnit.SelectedIndex), tmUnit)
                editCrackSupTempUnit.SelectedIndex = tmUnit


                editthermotemp.Text = Convert.ToDouble(textRead.ReadLine(), frm) 'Temp return
                editthermotempUnit.SelectedIndex = CInt(textRead.ReadLine()) 'Temp return Units

                editthermotemp.Text = returntempusingUnitAbsolute(returntokelvinAbsolute(CDbl(editthermotemp.Text), editthermotempUnit.SelectedIndex), tmUnit)
                editthermotempUnit.SelectedIndex = tmUnit



                '------- The below code is for open the performance curve

                CracSpeciModule.num = CInt(textRead.ReadLine())
                ' Curve header: the point count read just above, a reference flow rate and unit,
                ' the method, a thermostat temperature and unit, then unit indexes for the return,
                ' supply, drop and heat columns.
                flowRate = Convert.ToDouble(textRead.ReadLine(), frm)
                flowRateUnit = CInt(textRead.ReadLine())
                CracSpeciModule.method = CInt(textRead.ReadLine())


                tstat = Convert.ToDouble(textRead.ReadLine(), frm) ' temperature for averta ratio
                tstatu = CInt(textRead.ReadLine()) ' Temperature unit
                retu = CInt(textRead.ReadLine()) 'Temperature unit of Data1
                tempu = CInt(textRead.ReadLine()) 'Temperature unit of Data3
                dropu = CInt(textRead.ReadLine()) 'Temperature unit of Data5
                heatu = CInt(textRead.ReadLine()) 'Temperature unit of Heat Capicity Data2


                ' ReDim(n) gives n+1 slots, so each array has one element more than the points
                ' read; with num 0 the arrays hold a single zero and the loops below do not run.
                ReDim data1(CracSpeciModule.num)
                ReDim data2(CracSpeciModule.num)
                ReDim CracSpeciModule.data3(CracSpeciModule.num)
                ReDim CracSpeciModule.data4(CracSpeciModule.num)
                ReDim CracSpeciModule.data5(CracSpeciModule.num)
                ReDim atu(CracSpeciModule.num)
                ReDim hru(CracSpeciModule.num)
                ReDim stu(CracSpeciModule.num)
                ReDim tdu(CracSpeciModule.num)

                ' Each point takes nine lines in 1.0052, 1.006 and 1.1 files and six in 1.005
                ' files, where supply temperature, airflow and drop stay zero from the ReDim.
                ' Example: num 3 in a 1.1 file consumes 27 lines.
                For i1 = 0 To CracSpeciModule.num - 1

                    data1(i1) = Convert.ToDouble(textRead.ReadLine(), frm) 'Return Temperature
                    data2(i1) = Convert.ToDouble(textRead.ReadLine(), frm) 'Heat Capicty
                    If newVersion = 1.0052 Or newVersion = 1.006 Or newVersion = 1.1 Then
                        CracSpeciModule.data3(i1) = Convert.ToDouble(textRead.ReadLine(), frm) 'Suply Temperature
                        CracSpeciModule.data4(i1) = Convert.ToDouble(textRead.ReadLine(), frm) 'Airflow rate
                        CracSpeciModule.data5(i1) = Convert.ToDouble(textRead.ReadLine(), frm) 'Temperature Drop
                    End If


                    atu(i1) = CInt(textRead.ReadLine()) 'Airflow rate unit

                    hru(i1) = CInt(textRead.ReadLine()) 'Heat removal Unit

                    stu(i1) = CInt(textRead.ReadLine()) 'Supply temperature unit

                    tdu(i1) = CInt(textRead.ReadLine()) 'Temperature drop unit

                Next


                ' Supply temperatures are converted as absolute values from tempu and drops as
                ' differences from dropu. data2 is converted only for method 1 (absolute, from
                ' tempu) or method 2 (difference, from dropu); other methods keep it as read.
                For i3 = 0 To CracSpeciModule.num - 1

                    CracSpeciModule.data3(i3) = returntempusingUnitAbsolute(returntokelvinAbsolute(CracSpeciModule.data3(i3), tempu), tmUnit)
                    CracSpeciModule.data5(i3) = returntempusingUnit(returntoKelvin(CracSpeciModule.data5(i3), dropu), tmUnit)

                    If (CracSpeciModule.method = 1) Then
                        data2(i3) = returntempusingUnitAbsolute(returntokelvinAbsolute(data2(i3), tempu), tmUnit)
                    End If

                    If (CracSpeciModule.method = 2) Then
                        data2(i3) = returntempusingUnit(returntoKelvin(data2(i3), dropu), tmUnit)
                    End If
                Next
                ' Once points exist, the column unit indexes are set to tmUnit to match the
                ' converted values; with zero points the file's indexes are kept.
                If CracSpeciModule.num > 0 Then
                    tempu = tmUnit
                    dropu = tmUnit
                    retu = tmUnit

                End If
                ' The curve is copied into the object's pCurve; the shared module arrays stay
                ' filled too, so both carry the same curve.
                crackObject(Crac_id).pCurve.num = CracSpeciModule.num
                crackObject(Crac_id).pCurve.method = CracSpeciModule.method
                crackObject(Crac_id).pCurve.flowRate = flowRate
                crackObject(Crac_id).pCurve.flowRateUnit = flowRateUnit
                crackObject(Crac_id).pCurve.method = CracSpeciModule.method
                crackObject(Crac_id).pCurve.tstat = tstat
                crackObject(Crac_id).pCurve.tstatu = tstatu
                crackObject(Crac_id).pCurve.retu = retu
                crackObject(Crac_id).pCurve.tempu = tempu
                crackObject(Crac_id).pCurve.dropu = dropu
                crackObject(Crac_id).pCurve.heatu = heatu


                ' pCurve arrays use the same num+1 sizing as the working arrays.
                ReDim crackObject(Crac_id).pCurve.data1(crackObject(Crac_id).pCurve.num)
                ReDim crackObject(Crac_id).pCurve.data2(crackObject(Crac_id).pCurve.num)
                ReDim crackObject(Crac_id).pCurve.data3(crackObject(Crac_id).pCurve.num)
                ReDim crackObject(Crac_id).pCurve.data4(crackObject(Crac_id).pCurve.num)
                ReDim crackObject(Crac_id).pCurve.data5(crackObject(Crac_id).pCurve.num)
                ReDim crackObject(Crac_id).pCurve.atu(crackObject(Crac_id).pCurve.num)
                ReDim crackObject(Crac_id).pCurve.hru(crackObject(Crac_id).pCurve.num)
                ReDim crackObject(Crac_id).pCurve.stu(crackObject(Crac_id).pCurve.num)
                ReDim crackObject(Crac_id).pCurve.tdu(crackObject(Crac_id).pCurve.num)

                For j1 = 0 To crackObject(Crac_id).pCurve.num - 1
                    ' data1 is taken as unit index 0, converted to retu (tmUnit when points exist)
                    ' and rounded to three decimals.
                    crackObject(Crac_id).pCurve.data1(j1) = Math.Round(returntempusingUnitAbsolute(returntokelvinAbsolute(data1(j1), 0), retu), 3)
                    crackObject(Crac_id).pCurve.data2(j1) = data2(j1)
                    crackObject(Crac_id).pCurve.data3(j1) = CracSpeciModule.data3(j1)
                    crackObject(Crac_id).pCurve.data4(j1) = CracSpeciModule.data4(j1)
                    crackObject(Crac_id).pCurve.data5(j1) = CracSpeciModule.data5(j1)
                    crackObject(Crac_id).pCurve.atu(j1) = atu(j1)
                    ' atu is always copied, but only the unit array matching the method is: hru
                    ' for 0, stu for 1, tdu for 2; the other two stay zero from the ReDim.
                    If crackObject(Crac_id).pCurve.method = 0 Then
                        crackObject(Crac_id).pCurve.hru(j1) = hru(j1)
                    End If

                    If crackObject(Crac_id).pCurve.method = 1 Then
                        crackObject(Crac_id).pCurve.stu(j1) = stu(j1)
                    End If

                    If crackObject(Crac_id).pCurve.method = 2 Then
                        crackObject(Crac_id).pCurve.tdu(j1) = tdu(j1)
                    End If

                Next

                ' Inlet block: count, opening length and width, their two units, then four lines
                ' per inlet: x offset, its unit, z offset, its unit. Example: two inlets take 5 +
                ' 8 = 13 lines.
                inlet_num = CInt(textRead.ReadLine())
                inlet_len = Convert.ToDouble(textRead.ReadLine(), frm)
                inlet_wid = Convert.ToDouble(textRead.ReadLine(), frm)
                inlet_lunit = CInt(textRead.ReadLine())
                inlet_wunit = CInt(textRead.ReadLine())
                ReDim inlet_offx(inlet_num)
                ReDim inlet_offxu(inlet_num)
                ReDim inlet_offz(inlet_num)
                ReDim inlet_offzu(inlet_num)

                For i1 = 0 To inlet_num - 1
                    inlet_offx(i1) = Convert.ToDouble(textRead.ReadLine(), frm)
                    inlet_offxu(i1) = CInt(textRead.ReadLine())
                    inlet_offz(i1) = Convert.ToDouble(textRead.ReadLine(), frm)
                    inlet_offzu(i1) = CInt(textRead.ReadLine())

                Next


                ' The outlet block has the same layout as the inlet block and follows it directly.
                outlet_num = CInt(textRead.ReadLine())
                outlet_len = Convert.ToDouble(textRead.ReadLine(), frm)
                outlet_wid = Convert.ToDouble(textRead.ReadLine(), frm)
                outlet_lunit = CInt(textRead.ReadLine())
                outlet_wunit = CInt(textRead.ReadLine())
                ReDim outlet_offx(outlet_num)
                ReDim outlet_offxu(outlet_num)
                ReDim outlet_offz(outlet_num)
                ReDim outlet_offzu(outlet_num)


                For i1 = 0 To outlet_num - 1
                    outlet_offx(i1) = Convert.ToDouble(textRead.ReadLine(), frm)
                    outlet_offxu(i1) = CInt(textRead.ReadLine())
                    outlet_offz(i1) = Convert.ToDouble(textRead.ReadLine(), frm)
                    outlet_offzu(i1) = CInt(textRead.ReadLine())

                Next

                ' For DataAire the openings follow the body swap: length and width trade values
                ' and units, and each x offset trades with its z offset. Example: an inlet 0.6 by
                ' 0.3 at x 0.1, z 0.2 becomes 0.3 by 0.6 at x 0.2, z 0.1.
                If type = "DataAire" Then


                    Dim di, do1, di1, do2 As Integer
                    di = inlet_num
                    do1 = outlet_num

                    Dim le, wid, le1, wid1 As Double
                    Dim leu, wdu, leu1, wdu1 As Integer
                    le = inlet_len
                    leu = inlet_lunit
                    wid = inlet_wid
                    wdu = inlet_wunit
                    le1 = outlet_len
                    leu1 = outlet_lunit
                    wid1 = outlet_wid
                    wdu1 = outlet_wunit

                    Dim dof(inlet_num) As Double
                    Dim dofu(inlet_num) As Integer
                    Dim doz(inlet_num) As Double
                    Dim dozu(inlet_num) As Integer
                    Dim dio2(outlet_num) As Double
                    Dim diou(outlet_num) As Integer
                    Dim dio(outlet_num) As Double
                    Dim dioz(outlet_num) As Integer
                    Dim i2 As Integer
                    For i2 = 0 To inlet_num - 1
                        dof(i2) = inlet_offx(i2)
                        dofu(i2) = inlet_offxu(i2)
                        doz(i2) = inlet_offz(i2)
                        dozu(i2) = inlet_offzu(i2)
                    Next

                    For i2 = 0 To outlet_num - 1
                        dio2(i2) = outlet_offx(i2)
                        diou(i2) = outlet_offxu(i2)
                        dio(i2) = outlet_offz(i2)
                        dioz(i2) = outlet_offzu(i2)
                    Next
                    inlet_num = di
                    inlet_len = wid
                    inlet_wid = le
                    inlet_lunit = wdu
                    inlet_wunit = leu
                    ' ReDim without Preserve clears these arrays, which is why the offsets were
                    ' first copied into local arrays.
                    ReDim inlet_offx(di)
                    ReDim inlet_offxu(di)
                    ReDim inlet_offz(di)
                    ReDim inlet_offzu(di)

                    For i1 = 0 To inlet_num - 1
                        inlet_offx(i1) = doz(i1)
                        inlet_offxu(i1) = dozu(i1)
                        inlet_offz(i1) = dof(i1)
                        inlet_offzu(i1) = dofu(i1)
                    Next


                    outlet_num = do1
                    outlet_len = wid1
                    outlet_wid = le1
                    outlet_lunit = wdu1
                    outlet_wunit = leu1
                    ReDim outlet_offx(do1)
                    ReDim outlet_offxu(do1)
                    ReDim outlet_offz(do1)
                    ReDim outlet_offzu(do1)


                    For i1 = 0 To outlet_num - 1
                        outlet_offx(i1) = dio(i1)
                        outlet_offxu(i1) = dioz(i1)
                        outlet_offz(i1) = dio2(i1)
                        outlet_offzu(i1) = diou(i1)

                    Next
                End If

                ' The colour is stored as a single ARGB integer.
                editCrackColor.BackColor = Color.FromArgb(CInt(textRead.ReadLine()))

                ' Stored flags are read only for 1.0052 and 1.006 files. Other files take the Else
                ' branch and get flags derived from the capacity control.
                If (newVersion = 1.0052 Or newVersion = 1.006) Then

                    ' Seven flag lines are read: four for the unit, then three for its curve.
                    crackObject(Crac_id).libcool = CBool(textRead.ReadLine())
                    crackObject(Crac_id).libtempdrop = CBool(textRead.ReadLine())
                    crackObject(Crac_id).libperform = CBool(textRead.ReadLine())
                    crackObject(Crac_id).libsuptemp = CBool(textRead.ReadLine())

                    crackObject(Crac_id).pCurve.libcool = CBool(textRead.ReadLine())
                    crackObject(Crac_id).pCurve.libtempdrop = CBool(textRead.ReadLine())
                    crackObject(Crac_id).pCurve.libsuptemp = CBool(textRead.ReadLine())

                Else

                    ' Exactly one of the four flags is set for capacity index 0 to 3; another
                    ' index leaves the unit's flags at their previous values, while the curve
                    ' flags below are cleared in every case.
                    If (editCrackCCspec.SelectedIndex = 0) Then

                        crackObject(Crac_id).libcool = True
                        crackObject(Crac_id).libtempdrop = False
                        crackObject(Crac_id).libperform = False
                        crackObject(Crac_id).libsuptemp = False

                    End If

                    If (editCrackCCspec.SelectedIndex = 1) Then

                        crackObject(Crac_id).libcool = False
                        crackObject(Crac_id).libtempdrop = True
                        crackObject(Crac_id).libperform = False
                        crackObject(Crac_id).libsuptemp = False

                    End If

                    If (editCrackCCspec.SelectedIndex = 2) Then

                        crackObject(Crac_id).libcool = False
                        crackObject(Crac_id).libtempdrop = False
                        crackObject(Crac_id).libperform = True
                        crackObject(Crac_id).libsuptemp = False

                    End If

                    If (editCrackCCspec.SelectedIndex = 3) Then

                        crackObject(Crac_id).libcool = False
                        crackObject(Crac_id).libtempdrop = False
                        crackObject(Crac_id).libperform = False
                        crackObject(Crac_id).libsuptemp = True

                    End If

                    crackObject(Crac_id).pCurve.libcool = False
                    crackObject(Crac_id).pCurve.libtempdrop = False
                    crackObject(Crac_id).pCurve.libsuptemp = False


                End If


                textRead.Close()
                End Using

            Else

                ' The message names the object's current cracLib value, not the name argument; the
                ' unit then becomes a user-defined "New" entry and the type combo is switched to
                ' match.
                MsgBox("""" & crackObject(Crac_id).cracLib & """" & " Component is not available in the Database.", MsgBoxStyle.Information, "CoolSim - Database")

                crackObject(Crac_id).cracLib = "New"
                crackObject(Crac_id).cracLibType = "User Defined"
                crackObject(Crac_id).udef = True
                cracType.SelectedItem = "New"

            End If

        End If

        ' The selection saved before loading is put back whether the file was read or not found.
        DesignSurface1.SelectedObject = tempSelectedObj


    End Sub

End Class
