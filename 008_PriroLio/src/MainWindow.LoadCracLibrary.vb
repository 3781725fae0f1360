' Reads the legacy CRAC definition files (*.def) of one maker folder, or of the user folder, and
' turns each file into a catalog object that is inserted into the given library. For each file, a
' Crac object gets a GUID taken by position from a list shared across calls, a corrected name, and
' a "Legacy" container. The container is filled by reading the file line by line in a fixed order.
' Some lines appear only for certain format versions, and two layout fixes apply to one maker
' type. Performance-curve and inlet/outlet data pass through fields declared outside this method,
' which are overwritten for every file. Every read is positional, so the read order must match the
' file layout exactly.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads every .def file of the folder chosen by type under path into library. Guids and Pos
    ''' together keep GUIDs stable between loads: Pos is ByRef and indexes Guids, so a caller that
    ''' makes several calls, one per type, with the same list and counter gives each file the same
    ''' GUID on every run, as long as the set and order of files stay the same. A parse error inside
    ''' a file leaves the method through the Finally block, so files after it are not loaded.
    ''' </summary>
    Public Sub loadCRACLibrary(ByVal type As String, ByVal library As Welvoro.Comm.Containers.ILibraryComm, ByVal path As String, ByVal Guids As List(Of String), ByVal dropLegacy As Boolean, ByRef Pos As Integer)
        Dim numsep As New System.Globalization.NumberFormatInfo ' used to change number decimal separator.
        'Reset Decimal Point to .
        numsep.NumberDecimalSeparator = "."

        Dim tempstring As String
        Dim dir As String = ""
        Dim filesarr As String()
        Dim fpath As String
        Dim i As Integer
        Dim legvar As String
        Dim libLegFormatVersion As Double
        ' This is the number of leading characters of the model name used as its group name. It is
        ' 2 for every type except one maker, which sets it to 3 below.
        Dim cracLegAccGroupLen As Integer = 2

        'check which set of libraries (CRAC or User Defined)
        Dim sCompFolder As String = path

        ' Each known type string picks one folder under path. A type matching none of the five
        ' leaves dir empty, so the existence check fails and the method returns without changing
        ' Guids or Pos.
        If type = "Liebert" Then
            dir = sCompFolder & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\Liebert\"
        End If

        If type = "TopFlow_Liebert" Then
            dir = sCompFolder & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\TopFlow_Liebert\"
        End If

        If type = "APC" Then
            dir = sCompFolder & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\APC\"
            cracLegAccGroupLen = 3
        End If

        If type = "DataAire" Then
            dir = sCompFolder & "\CoolSim_Files\CoolSim_Lib\CRAC_Lib\DataAire\"
        End If

        If type = "User Defined" Then
            dir = sCompFolder & "\CoolSim_Files\User_Lib\CRAC_Lib\"
        End If

        'checks if directory exists if not returns to calling code
        If Not IO.Directory.Exists(dir) Then
            Exit Sub ' no libs
        End If

        ' Only the top level of the folder is searched. The order of files from GetFiles decides
        ' which Guids slot each file takes.
        filesarr = System.IO.Directory.GetFiles(dir, "*.def")

        For Each Filex As String In filesarr
            Dim CracLegLine As String
            Dim newobject As Welvoro.CoolSim.Comms.Crac
            ' The file is checked again after the listing, so a file removed in between is skipped
            ' without consuming a GUID slot.
            If System.IO.File.Exists(Filex) Then
                newobject = New Welvoro.CoolSim.Comms.Crac

                ' If the list is exactly as long as Pos, this is a new slot and the fresh GUID of
                ' the new object is appended. Otherwise the object takes the stored GUID. Example:
                ' with 3 stored GUIDs and Pos = 1, the object gets Guids(1) and Pos becomes 2.
                ' With Pos = 3, a new GUID is added and Pos becomes 4.
                If Guids.Count = Pos Then
                    Guids.Add(newobject.GUID)
                Else
                    newobject.GUID = Guids(Pos)
                End If
                Pos += 1

                Dim name As String = IO.Path.GetFileName(Filex)
                name = name.Replace(".def", "")
                'dropping DS026CS
                If name = "DS026CS" Then
                    Continue For
                End If
                'fixes CW names in PriroLio
                If name = "CW026CS" Then
                    name = "CW026DCS"
                ElseIf name = "CW038CS" Then
                    name = "CW038DCS"
                ElseIf name = "CW041CS" Then
                    name = "CW041DCS"
                ElseIf name = "CW051CS" Then
                    name = "CW051DCS"
                ElseIf name = "CW060CS" Then
                    name = "CW060DCS"
                ElseIf name = "CW076CS" Then
                    name = "CW076DCS"
                ElseIf name = "CW084CS" Then
                    name = "CW084DCS"
                ElseIf name = "CW106CS" Then
                    name = "CW106DCS"
                ElseIf name = "CW114CS" Then
                    name = "CW114DCS"
                ElseIf name = "CW146DC" Then
                    name = "CW146DC1"
                ElseIf name = "CW181DC" Then
                    name = "CW181DC1"
                End If
                newobject.IsArchivalItem = True
                newobject.Name = name
                ' Substring needs the name to be at least cracLegAccGroupLen characters long. With
                ' length 2, "CW026DCS" gives group "CW". A name shorter than the length throws
                ' here, before the Try block, and ends the whole load.
                newobject.ModelGroupName = name.Substring(0, cracLegAccGroupLen)
                newobject.ModelName = name
                newobject.MakerName = type
                'add legacy layer
                Dim crackObject As New Welvoro.Comm.Graphics.Geometry.LegacyContainer
                crackObject.Name = "Legacy"
                newobject.Add(crackObject)
                ' The reader is opened before Try so the Finally block can always close it, even
                ' when a later read or conversion fails.
                Dim Reader As New IO.StreamReader(Filex)
                Try
                Dim legacyLib As Welvoro.CoolSim.Legacy.InputStreamIntercept = Welvoro.CoolSim.Legacy.ConverterUtils.KickoffReader(Reader)

                ' The header is skipped by count and not by content, so these eight reads must
                ' stay in place for the version line to be found as the ninth line.
                CracLegLine = legacyLib.ReadLine ' name
                CracLegLine = legacyLib.ReadLine ' type
                CracLegLine = legacyLib.ReadLine ' description
                CracLegLine = legacyLib.ReadLine ' crac group
                CracLegLine = legacyLib.ReadLine ' info
                CracLegLine = legacyLib.ReadLine ' not used
                CracLegLine = legacyLib.ReadLine ' load
                CracLegLine = legacyLib.ReadLine ' not used
                tempstring = legacyLib.ReadLine ' version
                ' This yields 1.006, 1.0052 or 1.1 for the same text, each of which has one
                ' extra line to skip. Any other text, including "1.005", yields
                ' 1.005 with no extra line. Later branches test these stored values, not the raw
                ' string.
                If tempstring <> "1.006" And tempstring <> "1.0052" And tempstring <> "1.1" Then
                    libLegFormatVersion = 1.005
                Else
                    If tempstring <> "1.006" Then
                        libLegFormatVersion = If(tempstring = "1.1", 1.1, 1.0052)
                        CracLegLine = legacyLib.ReadLine ' not used
                    Else
                        libLegFormatVersion = 1.006
                        CracLegLine = legacyLib.ReadLine ' not used
                    End If
                End If
                ' These two lines are skipped for every version, after the optional extra line
                ' consumed above.
                CracLegLine = legacyLib.ReadLine ' not used
                CracLegLine = legacyLib.ReadLine ' not used
                'Air Flow Direction
                Dim tempCracAirFlowArr() As String = Split("+X,-X,+Z,-Z", ",")

                ' Both flow-direction entries are added with the option lists in their
                ' descriptions before the code decides whether their values come from the file or
                ' from defaults.
                Dim tempCracFlowDir As New Welvoro.Comm.Atoms.IntegerComm
                tempCracFlowDir.Name = "CRAC Flow Direction (Type)"
                tempCracFlowDir.Description = "Downflow,Frontflow"
                crackObject.Add(tempCracFlowDir)

                Dim tempCracAirFlow As New Welvoro.Comm.Atoms.StringComm
                tempCracAirFlow.Name = "CRAC Frontflow Direction"
                tempCracAirFlow.Description = "+X,-X,+Z,-Z"
                crackObject.Add(tempCracAirFlow)
                ' Only 1.1 files carry the two flow-direction lines. Other versions get direction
                ' 0 and "+X", and a 1.1 file with an empty second line also falls back to "+X".
                If libLegFormatVersion = 1.1 Then
                    tempCracFlowDir.Value = legacyLib.ReadLine
                    tempCracAirFlow.Value = legacyLib.ReadLine
                    If tempCracAirFlow.Value = "" Then tempCracAirFlow.Value = "+X"
                Else
                    tempCracFlowDir.Value = 0
                    tempCracAirFlow.Value = "+X"
                End If
                CracLegLine = legacyLib.ReadLine ' not used
                CracLegLine = legacyLib.ReadLine ' not used
                ' The entry is looked up under the legacy container and cast with CType, so an
                ' entry of another type throws InvalidCastException and aborts the file.
                Dim bailLen As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).Len", crackObject), Welvoro.Comm.Atoms.DoubleComm)
                ' The hold is set before the value and cleared only after the unit code has been
                ' read further down. This follows the file layout: three dimensions, two skipped
                ' lines, then three unit codes in the same order.
                bailLen.IsUpdateOnHold = True
                bailLen.PreferredValue = Convert.ToDouble(legacyLib.ReadLine, numsep)

                Dim bailwidth As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).Wid", crackObject), Welvoro.Comm.Atoms.DoubleComm)
                bailwidth.IsUpdateOnHold = True
                bailwidth.PreferredValue = Convert.ToDouble(legacyLib.ReadLine, numsep)

                Dim bailhgt As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).Hgh", crackObject), Welvoro.Comm.Atoms.DoubleComm)
                bailhgt.IsUpdateOnHold = True
                bailhgt.PreferredValue = Convert.ToDouble(legacyLib.ReadLine, numsep)

                CracLegLine = legacyLib.ReadLine ' not used
                CracLegLine = legacyLib.ReadLine ' not used
                ' The unit line is an integer code. It is converted with CInt and used as an index
                ' into the unit table for lengths. A non-numeric line throws here.
                bailLen.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(CInt(legacyLib.ReadLine))
                bailLen.IsUpdateOnHold = False

                bailwidth.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(CInt(legacyLib.ReadLine))
                bailwidth.IsUpdateOnHold = False

                bailhgt.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(CInt(legacyLib.ReadLine))
                bailhgt.IsUpdateOnHold = False

                ' Only the exact text "1" gives True. Any other text, including "0" or an empty
                ' line, gives False.
                Dim tempFanOn As New Welvoro.Comm.Atoms.BoolComm
                tempFanOn.Name = "CRAC Fan Off Status"
                tempFanOn.Value = (legacyLib.ReadLine = "1")
                tempFanOn.Description = "ON,OFF"
                ' 0=ON / 1=Off
                crackObject.Add(tempFanOn)

                'swap length and width for DataAire
                If type = "DataAire" Then
                    Dim tempLenValue As Double = bailLen.PreferredValue
                    Dim tempLenUnits As String = bailLen.PreferredUnits
                    Dim tempWidValue As Double = bailwidth.PreferredValue
                    Dim tempWidUnits As String = bailwidth.PreferredUnits
                    bailLen.PreferredUnits = tempWidUnits
                    bailLen.PreferredValue = tempWidValue
                    bailwidth.PreferredUnits = tempLenUnits
                    bailwidth.PreferredValue = tempLenValue
                End If

                ' CBool on the line accepts "True"/"False" or a number, where "0" is False and any
                ' other number is True. Text that is neither throws.
                Dim tempCracVaneOnIf As Welvoro.Comm.Atoms.BoolComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).turningVane", crackObject), Welvoro.Comm.Atoms.BoolComm)

                tempCracVaneOnIf.Value = CBool(legacyLib.ReadLine())
                Dim tempCracVaneOptions As New Welvoro.Comm.Atoms.StringComm
                tempCracVaneOptions.Name = "CRAC Vane Options"
                crackObject.Add(tempCracVaneOptions)
                Dim tempCracVaneSelected As New Welvoro.Comm.Atoms.IntegerComm
                tempCracVaneSelected.Name = "CRAC Vane Selected Option"
                crackObject.Add(tempCracVaneSelected)
                Dim count As Integer
                ' The vane block is in the file only when vanes are on: a count, that many option
                ' lines, and the selected index. With vanes off, nothing is read and both vane
                ' entries keep their defaults. Example: count 3 with lines A, B, C gives "A,B,C".
                If tempCracVaneOnIf.Value Then
                    count = legacyLib.ReadLine
                    For i = 0 To count - 1
                        If i > 0 Then
                            tempCracVaneOptions.Value += ","
                        End If
                        tempCracVaneOptions.Value += legacyLib.ReadLine
                    Next
                    tempCracVaneSelected.Value = legacyLib.ReadLine
                End If
                ' Air flow, and the four quantities after it, follow one pattern: a numeric line,
                ' then a unit code that indexes the table for that quantity.
                Dim tempAirFlow As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).airFlow", crackObject), Welvoro.Comm.Atoms.DoubleComm)
                tempAirFlow.IsUpdateOnHold = True
                tempAirFlow.Value = Convert.ToDouble(legacyLib.ReadLine, numsep)
                tempAirFlow.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.FlowRate)(CInt(legacyLib.ReadLine))
                tempAirFlow.IsUpdateOnHold = False

                Dim tempCoolCapSpec As Welvoro.Comm.Atoms.IntegerComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).ccSpec", crackObject), Welvoro.Comm.Atoms.IntegerComm)
                ' The four labels appended after "::" are listed in the order of the codes 0 to 3
                ' read into Value. The same codes select the capacity flag further down for files
                ' without stored flags.
                tempCoolCapSpec.Description &= "::Cooling Capacity,Temperature Drop,Performance Data,Supply Temperature"
                tempCoolCapSpec.Value = CInt(legacyLib.ReadLine)

                Dim tempHeatRejec As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).heatRejec", crackObject), Welvoro.Comm.Atoms.DoubleComm)
                tempHeatRejec.IsUpdateOnHold = True
                tempHeatRejec.Value = Convert.ToDouble(legacyLib.ReadLine, numsep)
                tempHeatRejec.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Power)(CInt(legacyLib.ReadLine))
                tempHeatRejec.IsUpdateOnHold = False

                Dim tempTempDrop As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).tempDrop", crackObject), Welvoro.Comm.Atoms.DoubleComm)
                tempTempDrop.IsUpdateOnHold = True
                tempTempDrop.Value = Convert.ToDouble(legacyLib.ReadLine, numsep)
                tempTempDrop.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(CInt(legacyLib.ReadLine))
                tempTempDrop.IsUpdateOnHold = False

                Dim tempSupTemp As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).supTemp", crackObject), Welvoro.Comm.Atoms.DoubleComm)
                tempSupTemp.IsUpdateOnHold = True
                tempSupTemp.Value = Convert.ToDouble(legacyLib.ReadLine, numsep)
                tempSupTemp.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(CInt(legacyLib.ReadLine))
                tempSupTemp.IsUpdateOnHold = False

                Dim tempThermStat As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).thermoStat", crackObject), Welvoro.Comm.Atoms.DoubleComm)
                tempThermStat.IsUpdateOnHold = True
                tempThermStat.Value = Convert.ToDouble(legacyLib.ReadLine, numsep)
                tempThermStat.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(CInt(legacyLib.ReadLine))
                tempThermStat.IsUpdateOnHold = False

                ' These names are not declared in this method, so each file overwrites the values
                ' left by the previous file. The header lines for the performance curve are read
                ' in this order: row count, flow rate and its unit, method, thermostat value and
                ' its unit, then four file-level unit codes.
                CracSpeciModule.num = legacyLib.ReadLine
                flowRate = Convert.ToDouble(legacyLib.ReadLine, numsep)
                flowRateUnit = legacyLib.ReadLine
                CracSpeciModule.method = legacyLib.ReadLine
                tstat = Convert.ToDouble(legacyLib.ReadLine, numsep)
                tstatu = legacyLib.ReadLine
                retu = legacyLib.ReadLine
                tempu = legacyLib.ReadLine
                dropu = legacyLib.ReadLine
                heatu = legacyLib.ReadLine

                ' ReDim without Preserve allocates new zeroed arrays of num + 1 elements, and the
                ' loops fill indices 0 to num - 1. Because the arrays start zeroed, data3 to data5
                ' hold 0 for every row of a 1.005 file. A num of 0 reads no rows and produces no
                ' Data entries.
                ReDim data1(CracSpeciModule.num), data2(CracSpeciModule.num), CracSpeciModule.data3(CracSpeciModule.num), CracSpeciModule.data4(CracSpeciModule.num), CracSpeciModule.data5(CracSpeciModule.num)
                ReDim atu(CracSpeciModule.num), hru(CracSpeciModule.num), stu(CracSpeciModule.num), tdu(CracSpeciModule.num)
                ' Each row is two values, three more for the newer versions, then four unit lines.
                ' A version mismatch here shifts every read that follows.
                For i = 0 To CracSpeciModule.num - 1
                    data1(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                    data2(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                    ' The extra three columns are read only for files stored as 1.0052, 1.006 or
                    ' 1.1. For 1.005 files data3 to data5 are not read
                    ' from the file, yet they are still written to each Data entry below.
                    If libLegFormatVersion = 1.0052 Or libLegFormatVersion = 1.006 Or libLegFormatVersion = 1.1 Then
                        CracSpeciModule.data3(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                        CracSpeciModule.data4(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                        CracSpeciModule.data5(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                    End If
                    atu(i) = legacyLib.ReadLine
                    hru(i) = legacyLib.ReadLine
                    stu(i) = legacyLib.ReadLine
                    tdu(i) = legacyLib.ReadLine
                Next

                ' The curve container must be added before the lookups below, because they resolve
                ' their paths relative to it.
                Dim tempPerfCurve As New Welvoro.Comm.Containers.SimpleContainerComm
                tempPerfCurve.Name = "CRAC Performance Curve Module"
                crackObject.Add(tempPerfCurve)

                Dim tempPerfCurveNum As Welvoro.Comm.Atoms.IntegerComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.num", tempPerfCurve), Welvoro.Comm.Atoms.IntegerComm)
                tempPerfCurveNum.Value = CracSpeciModule.num

                Dim tempPerfMethod As Welvoro.Comm.Atoms.IntegerComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.method", tempPerfCurve), Welvoro.Comm.Atoms.IntegerComm)
                tempPerfMethod.Value = CracSpeciModule.method

                ' The flow rate and thermostat units are indexed with the unit text read earlier,
                ' converted implicitly to the integer key of the table.
                Dim tempPerfFlowRate As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.flowRate", tempPerfCurve), Welvoro.Comm.Atoms.DoubleComm)
                tempPerfFlowRate.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.FlowRate)(flowRateUnit)
                tempPerfFlowRate.PreferredValue = flowRate

                Dim tempPerfTstat As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.tstat", tempPerfCurve), Welvoro.Comm.Atoms.DoubleComm)
                tempPerfTstat.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(tstatu)
                tempPerfTstat.PreferredValue = tstat
                ' One "Data" container is created per row, and the five values of that row are
                ' looked up under it.
                For i = 0 To CracSpeciModule.num - 1
                    Dim tempPerfData As New Welvoro.Comm.Containers.SimpleContainerComm
                    tempPerfData.Name = "Data"
                    tempPerfCurve.Add(tempPerfData)

                    ' Each value is assigned while the unit from the file is set, and only
                    ' afterwards is the unit changed to tmUnit, a field not set in this method.
                    ' The same order is used for data2 to data5.
                    Dim tempPerfData1 As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.data1(dts)", tempPerfData), Welvoro.Comm.Atoms.DoubleComm)
                    tempPerfData1.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(tempu)
                    tempPerfData1.PreferredValue = data1(i)
                    tempPerfData1.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(tmUnit)
                    Dim tempPerfData2 As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.data2(dts)", tempPerfData), Welvoro.Comm.Atoms.DoubleComm)
                    ' The method chosen in the header picks the quantity and the file-level unit
                    ' for data2: 0 uses heatu, 1 uses tempu, 2 uses dropu. Any other method leaves
                    ' data2 with no quantity, unit or value set.
                    If CracSpeciModule.method = 0 Then
                        tempPerfData2.Quantity = "CoolingCapacity"
                        tempPerfData2.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.CoolingCapacity)(heatu)
                        tempPerfData2.PreferredValue = data2(i)
                        tempPerfData2.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.CoolingCapacity)(cpUnit)
                    ElseIf CracSpeciModule.method = 1 Then
                        tempPerfData2.Quantity = "Temperature"
                        tempPerfData2.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(tempu)
                        tempPerfData2.PreferredValue = data2(i)
                        tempPerfData2.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(tmUnit)
                    ElseIf CracSpeciModule.method = 2 Then ' 07/07/2011 - Method is now 2 in the new libraries instead of 3 (old method)
                        tempPerfData2.Quantity = "RelativeTemperature"
                        tempPerfData2.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.RelativeTemperature)(dropu)
                        tempPerfData2.PreferredValue = data2(i)
                        tempPerfData2.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.RelativeTemperature)(tmUnit)
                    End If
                    ' data3 to data5 are written for every version, using the file-level units
                    ' tempu, heatu and dropu, and tmUnit or cpUnit afterwards.
                    Dim tempPerfData3 As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.data3(dts)", tempPerfData), Welvoro.Comm.Atoms.DoubleComm)
                    tempPerfData3.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(tempu)
                    tempPerfData3.PreferredValue = CracSpeciModule.data3(i)
                    tempPerfData3.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(tmUnit)
                    Dim tempPerfData4 As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.data4(dts)", tempPerfData), Welvoro.Comm.Atoms.DoubleComm)
                    tempPerfData4.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.CoolingCapacity)(heatu)
                    tempPerfData4.PreferredValue = CracSpeciModule.data4(i)
                    tempPerfData4.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Power)(cpUnit)
                    Dim tempPerfData5 As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.data5(dts)", tempPerfData), Welvoro.Comm.Atoms.DoubleComm)
                    tempPerfData5.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.RelativeTemperature)(dropu)
                    tempPerfData5.PreferredValue = CracSpeciModule.data5(i)
                    tempPerfData5.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Temperature)(tmUnit)
                Next

                ' The inlet block is a count, a length and a width, their two unit codes, then
                ' four lines per inlet: x offset, its unit, z offset, its unit. The outlet block
                ' that follows has the same layout.
                inlet_num = legacyLib.ReadLine
                inlet_len = Convert.ToDouble(legacyLib.ReadLine, numsep)
                inlet_wid = Convert.ToDouble(legacyLib.ReadLine, numsep)
                inlet_lunit = legacyLib.ReadLine
                inlet_wunit = legacyLib.ReadLine
                ' As with the curve arrays, each array has count + 1 slots and only the first
                ' count are filled.
                ReDim inlet_offx(inlet_num), inlet_offxu(inlet_num), inlet_offz(inlet_num), inlet_offzu(inlet_num)
                For i = 0 To inlet_num - 1
                    inlet_offx(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                    inlet_offxu(i) = legacyLib.ReadLine
                    inlet_offz(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                    inlet_offzu(i) = legacyLib.ReadLine
                Next
                outlet_num = legacyLib.ReadLine
                outlet_len = Convert.ToDouble(legacyLib.ReadLine, numsep)
                outlet_wid = Convert.ToDouble(legacyLib.ReadLine, numsep)
                outlet_lunit = legacyLib.ReadLine
                outlet_wunit = legacyLib.ReadLine
                ReDim outlet_offx(outlet_num), outlet_offxu(outlet_num), outlet_offz(outlet_num), outlet_offzu(outlet_num)
                For i = 0 To outlet_num - 1
                    outlet_offx(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                    outlet_offxu(i) = legacyLib.ReadLine
                    outlet_offz(i) = Convert.ToDouble(legacyLib.ReadLine, numsep)
                    outlet_offzu(i) = legacyLib.ReadLine
                Next
                ' 14/03/2012
                ' flip the data since dataaire flip x and y for the inlets and outlets arrays from what others makers use.
                If (type = "DataAire") Then
                    Dim inlet_num_t As Integer = inlet_num
                    Dim outlet_num_t As Integer = outlet_num
                    Dim inlet_len_t As Double = inlet_len
                    Dim inlet_lunit_t As Integer = inlet_lunit
                    Dim inlet_wid_t As Double = inlet_wid
                    Dim inlet_wunit_t As Integer = inlet_wunit
                    Dim outlet_len_t As Double = outlet_len
                    Dim outlet_lunit_t As Integer = outlet_lunit
                    Dim outlet_wid_t As Double = outlet_wid
                    Dim outlet_wunit_t As Integer = outlet_wunit
                    Dim inlet_offx_t(inlet_num) As Double
                    Dim inlet_offxu_t(inlet_num) As Integer
                    Dim inlet_offz_t(inlet_num) As Double
                    Dim inlet_offzu_t(inlet_num) As Integer
                    Dim outlet_offx_t(outlet_num) As Double
                    Dim outlet_offxu_t(outlet_num) As Integer
                    Dim outlet_offz_t(outlet_num) As Double
                    Dim outlet_offzu_t(outlet_num) As Integer
                    'copy arrays
                    For i = 0 To inlet_num - 1
                        inlet_offx_t(i) = inlet_offx(i)
                        inlet_offxu_t(i) = inlet_offxu(i)
                        inlet_offz_t(i) = inlet_offz(i)
                        inlet_offzu_t(i) = inlet_offzu(i)
                    Next
                    For i = 0 To outlet_num - 1
                        outlet_offx_t(i) = outlet_offx(i)
                        outlet_offxu_t(i) = outlet_offxu(i)
                        outlet_offz_t(i) = outlet_offz(i)
                        outlet_offzu_t(i) = outlet_offzu(i)
                    Next
                    'flip arrays
                    inlet_num = inlet_num_t
                    inlet_len = inlet_wid_t
                    inlet_wid = inlet_len_t
                    inlet_lunit = inlet_wunit_t
                    inlet_wunit = inlet_lunit_t
                    ReDim inlet_offx(inlet_num_t)
                    ReDim inlet_offxu(inlet_num_t)
                    ReDim inlet_offz(inlet_num_t)
                    ReDim inlet_offzu(inlet_num_t)
                    For i = 0 To inlet_num - 1
                        inlet_offx(i) = inlet_offz_t(i)
                        inlet_offxu(i) = inlet_offzu_t(i)
                        inlet_offz(i) = inlet_offx_t(i)
                        inlet_offzu(i) = inlet_offxu_t(i)
                    Next
                    outlet_num = outlet_num_t
                    outlet_len = outlet_wid_t
                    outlet_wid = outlet_len_t
                    outlet_lunit = outlet_wunit_t
                    outlet_wunit = outlet_lunit_t
                    ReDim outlet_offx(outlet_num_t)
                    ReDim outlet_offxu(outlet_num_t)
                    ReDim outlet_offz(outlet_num_t)
                    ReDim outlet_offzu(outlet_num_t)
                    For i = 0 To outlet_num - 1
                        outlet_offx(i) = outlet_offz_t(i)
                        outlet_offxu(i) = outlet_offzu_t(i)
                        outlet_offz(i) = outlet_offx_t(i)
                        outlet_offzu(i) = outlet_offxu_t(i)
                    Next
                End If
                ' The inlet entries are resolved under the inl container, so the "Returns" list
                ' and each "Return" are built beneath it.
                Dim tempInl As Welvoro.Comm.Containers.SimpleContainerComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).inl", crackObject), Welvoro.Comm.Containers.SimpleContainerComm)

                Dim tempInletNum As Welvoro.Comm.Atoms.IntegerComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).inl.num", tempInl), Welvoro.Comm.Atoms.IntegerComm)
                tempInletNum.Value = inlet_num

                Dim tempInletLen As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).inl.len", tempInl), Welvoro.Comm.Atoms.DoubleComm)
                tempInletLen.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(inlet_lunit)
                tempInletLen.PreferredValue = inlet_len

                Dim tempInletWid As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).inl.wid", tempInl), Welvoro.Comm.Atoms.DoubleComm)
                tempInletWid.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(inlet_wunit)
                tempInletWid.PreferredValue = inlet_wid

                ' One "Return" container per inlet holds the offsets of that inlet, each with its
                ' own unit code.
                Dim tempInletRet As New Welvoro.Comm.Containers.SimpleContainerComm
                tempInletRet.Name = "Returns"
                tempInl.Add(tempInletRet)
                For i = 0 To inlet_num - 1
                    Dim tempInletReturn As New Welvoro.Comm.Containers.SimpleContainerComm
                    tempInletReturn.Name = "Return"
                    tempInletRet.Add(tempInletReturn)

                    Dim tempInletOffX As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).inl.offx(l)", tempInletReturn), Welvoro.Comm.Atoms.DoubleComm)
                    tempInletOffX.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(inlet_offxu(i))
                    tempInletOffX.PreferredValue = inlet_offx(i)
                    Dim tempInletOffZ As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).inl.offz(l)", tempInletReturn), Welvoro.Comm.Atoms.DoubleComm)
                    tempInletOffZ.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(inlet_offzu(i))
                    tempInletOffZ.PreferredValue = inlet_offz(i)
                Next

                ' The outlet side mirrors the inlet side, with a "Supplies" list holding one
                ' "Supply" per outlet.
                Dim tempOut As Welvoro.Comm.Containers.SimpleContainerComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).out", crackObject), Welvoro.Comm.Containers.SimpleContainerComm)

                Dim tempOutNum As Welvoro.Comm.Atoms.IntegerComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).out.num", tempOut), Welvoro.Comm.Atoms.IntegerComm)
                tempOutNum.Value = outlet_num

                Dim tempOutLen As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).out.len", tempOut), Welvoro.Comm.Atoms.DoubleComm)
                tempOutLen.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(outlet_lunit)
                tempOutLen.PreferredValue = outlet_len

                Dim tempOutWid As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).out.wid", tempOut), Welvoro.Comm.Atoms.DoubleComm)
                tempOutWid.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(outlet_wunit)
                tempOutWid.PreferredValue = outlet_wid

                Dim tempOutSupply As New Welvoro.Comm.Containers.SimpleContainerComm
                tempOutSupply.Name = "Supplies"
                tempOut.Add(tempOutSupply)
                For i = 0 To outlet_num - 1
                    Dim tempOutSupplyDir As New Welvoro.Comm.Containers.SimpleContainerComm
                    tempOutSupplyDir.Name = "Supply"
                    tempOutSupply.Add(tempOutSupplyDir)

                    Dim tempOutOffX As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).out.offx(l)", tempOutSupplyDir), Welvoro.Comm.Atoms.DoubleComm)
                    tempOutOffX.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(outlet_offxu(i))
                    tempOutOffX.PreferredValue = outlet_offx(i)
                    Dim tempOutOffZ As Welvoro.Comm.Atoms.DoubleComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).out.offz(l)", tempOutSupplyDir), Welvoro.Comm.Atoms.DoubleComm)
                    tempOutOffZ.PreferredUnits = Welvoro.CoolSim.Legacy.ConverterUtils.m_quantityToUnits(Welvoro.CoolSim.Legacy.ConverterUtils.Quantities.Length)(outlet_offzu(i))
                    tempOutOffZ.PreferredValue = outlet_offz(i)
                Next

                ' The color line is one signed 32-bit ARGB integer passed to Color.FromArgb. A
                ' value whose top byte is 0 gives a fully transparent color.
                Dim tempColor As Welvoro.Comm.AtomLists.ColorComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).color", crackObject), Welvoro.Comm.AtomLists.ColorComm)
                tempColor.SetFromSystemColor(System.Drawing.Color.FromArgb(CInt(legacyLib.ReadLine)))
                ' set the CRACS with Fixed defaults.
                Dim ccoolObj As Welvoro.Comm.Atoms.BoolComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).libcool", crackObject), Welvoro.Comm.Atoms.BoolComm)
                If ccoolObj Is Nothing Then ccoolObj = New Welvoro.Comm.Atoms.BoolComm
                Dim ctempdropObj As Welvoro.Comm.Atoms.BoolComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).libtempdrop", crackObject), Welvoro.Comm.Atoms.BoolComm)
                If ctempdropObj Is Nothing Then ctempdropObj = New Welvoro.Comm.Atoms.BoolComm
                Dim cperformObj As Welvoro.Comm.Atoms.BoolComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).libperform", crackObject), Welvoro.Comm.Atoms.BoolComm)
                If cperformObj Is Nothing Then cperformObj = New Welvoro.Comm.Atoms.BoolComm
                Dim csuptempObj As Welvoro.Comm.Atoms.BoolComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).libsuptemp", crackObject), Welvoro.Comm.Atoms.BoolComm)
                If csuptempObj Is Nothing Then csuptempObj = New Welvoro.Comm.Atoms.BoolComm

                Dim pcoolObj As Welvoro.Comm.Atoms.BoolComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.libcool", tempPerfCurve), Welvoro.Comm.Atoms.BoolComm)
                Dim ptempdropObj As Welvoro.Comm.Atoms.BoolComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.libtempdrop", tempPerfCurve), Welvoro.Comm.Atoms.BoolComm)
                Dim psuptempObj As Welvoro.Comm.Atoms.BoolComm = CType(Welvoro.CoolSim.Legacy.ConverterUtils.GetCommFromVar("crackObject(i).pCurve.libsuptemp", tempPerfCurve), Welvoro.Comm.Atoms.BoolComm)

                ' Only 1.0052 and 1.006 files store the seven flag lines: four for the unit and
                ' three for the curve. Version 1.005 and 1.1 files derive the unit flags from the
                ' capacity code instead, and clear the curve flags.
                If libLegFormatVersion = 1.0052 Or libLegFormatVersion = 1.006 Then
                    ccoolObj.Value = legacyLib.ReadLine
                    ctempdropObj.Value = legacyLib.ReadLine
                    cperformObj.Value = legacyLib.ReadLine
                    csuptempObj.Value = legacyLib.ReadLine
                    pcoolObj.Value = legacyLib.ReadLine
                    ptempdropObj.Value = legacyLib.ReadLine
                    psuptempObj.Value = legacyLib.ReadLine
                Else
                    ' use misc. Legacy components to re-create the mode...
                    If tempCoolCapSpec.Value = 0 Then
                        ccoolObj.Value = True
                        ctempdropObj.Value = False
                        cperformObj.Value = False
                        csuptempObj.Value = False
                    Else
                        If tempCoolCapSpec.Value = 1 Then
                            ccoolObj.Value = False
                            ctempdropObj.Value = True
                            cperformObj.Value = False
                            csuptempObj.Value = False
                        Else
                            If tempCoolCapSpec.Value = 2 Then
                                ccoolObj.Value = False
                                ctempdropObj.Value = False
                                cperformObj.Value = True
                                csuptempObj.Value = False
                            ElseIf tempCoolCapSpec.Value = 3 Then
                                ccoolObj.Value = False
                                ctempdropObj.Value = False
                                cperformObj.Value = False
                                csuptempObj.Value = True
                            End If
                        End If
                    End If
                    ' With no stored flags, the three curve flags are always cleared for these
                    ' versions.
                    pcoolObj.Value = False
                    ptempdropObj.Value = False
                    psuptempObj.Value = False
                End If
                ' This is reached only when every read succeeded. An exception above still closes
                ' the reader in the Finally block below.
                legacyLib.Close()

                ' RefreshFromLegacy runs only after the whole file has been read and the stream
                ' closed, so it sees a complete legacy layer.
                newobject.RefreshFromLegacy(library.CurrentContext)
                ' The legacy layer is closed out only when the variable is exactly "0". An unset
                ' variable gives Nothing, which does not equal "0", so the layer is kept.
                If Environment.GetEnvironmentVariable("COOLSIM_KEEP_LEGACY") = "0" Then newobject.Legacy.CloseOut(ccoolObj.CurrentContext)

                ' The object is inserted into the "CRAC_Catalog" library first, and only then
                ' handed to the recycle library.
                library.InsertInLibrary("CRAC_Catalog", newobject, library.CurrentContext)
                library.CurrentContext.CurrentApplication.GetRecycleLibrary().RecycleObject(newobject, library.CurrentContext)
                Finally
                    Reader.Close()
                End Try
            End If
        Next

    End Sub

End Class
