' Reads .jou result files for a simulation run and writes the parsed numbers into the main
' window's shared rack, cable and supplemental-cooler arrays. Each file is read line by line, and
' the code decides how many lines belong to each object from its flag, make, position count and
' server count, so the line order in a file must match the object order in those arrays. The value
' on a line is the text after " = ", parsed with "." as the decimal separator. readRackData loads
' server temperatures, derives flow rates from rack builder data, calls readcc_under_rackdata,
' then loads heat flux; ReturnValForRack reduces per-server values to one value per rack position.
' readcable_cutoutData and readXDVData are called on their own, and every reader picks the base
' folder or a per-trial folder from the same ArrAllParaSim, ParaSimFlag and combo-box state.
Imports System
Imports System.Drawing
Imports System.IO
Imports Welvoro.Coolsim
Imports System.Data.Odbc
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Runtime.CompilerServices
Imports System.Collections
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports Welvoro.RSFLib
Imports System.Math

Imports Welvoro.Comm
Imports Welvoro.Comm.Gui
Imports Welvoro.Coolsim.Configuration

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills min_itemp, max_itemp, ave_itemp, outlet_temp, flowRate and heat_flux for every flagged
    ''' rack from pp-rackrow.jou and rack-flux.jou, and also calls readcc_under_rackdata. Returns
    ''' False when either file is missing or any read or parse step throws; values already stored
    ''' stay in place.
    ''' </summary>
    Public Function readRackData() As Boolean

        Dim rack_data_file_path As String
        Dim rackNum As Integer
        Dim index_file As StreamReader
        Dim splitRegex As Regex
        Dim nfi As New NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        Dim tokens() As String
        Dim cri_heat_flux() As Double
        Dim parasimvo As ParaSimVO
        Dim findex As Integer
        ' Any exception ends the method. The handler shows the error and returns False.
        Try
            ' With a parallel simulation active and a trial selected, the files sit in a subfolder
            ' named SimName plus the trial number. If ParaSimFlag is 1 but nothing is selected,
            ' the path stays unset, File.Exists returns False and the method stops with the
            ' message.
            If (ArrAllParaSim.Count > 0 And ParaSimFlag = 1) Then
                If cmbParaSimForCV.SelectedIndex <> -1 Then
                    ' The text after the first five characters of the item is the trial number.
                    ' For example, "Trial2" gives "2", so the path is SimLoc\A\A2\pp-rackrow.jou
                    ' when SimName is "A".
                    Dim trial_num_str As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                    rack_data_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & trial_num_str.ToString & "\pp-rackrow.jou"
                End If
            Else
                rack_data_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\pp-rackrow.jou"

            End If

            If System.IO.File.Exists(rack_data_file_path) = False Then
                MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
                Return False

            End If
            index_file = New StreamReader(rack_data_file_path)

            splitRegex = New Regex(" = ")

            ReDim cri_heat_flux(rack_count)
            For rackNum = 0 To rack_count - 1
                ' Unflagged racks consume no lines. For flagged racks, each ReDim makes num + 1
                ' elements, but only indexes 0 to num - 1 are filled.
                If rackObject(rackNum).flag Then

                    'Read Server Temperature Start
                    ReDim rackObject(rackNum).min_itemp(rackObject(rackNum).num)
                    ReDim rackObject(rackNum).max_itemp(rackObject(rackNum).num)
                    ReDim rackObject(rackNum).ave_itemp(rackObject(rackNum).num)
                    ReDim rackObject(rackNum).outlet_temp(rackObject(rackNum).num)
                    ' Without a rack builder, each rack position takes five lines: min, max,
                    ' average and outlet temperature, then one line that is skipped.
                    If rackObject(rackNum).RackBuilderFlag = 0 Then
                        'No rack builder object

                        For findex = 0 To rackObject(rackNum).num - 1
                            ' tokens(1) is the text after the first " = ". A line without that
                            ' separator makes tokens(1) throw, which ends the whole method through
                            ' the outer handler.
                            tokens = Regex.Split(index_file.ReadLine, " = ")

                            'min

                            rackObject(rackNum).min_itemp(findex) = Convert.ToDouble(tokens(1), nfi)
                            ' Each stored temperature is the parsed number passed through
                            ' returntoFah.
                            rackObject(rackNum).min_itemp(findex) = returntoFah(rackObject(rackNum).min_itemp(findex))

                            tokens = Regex.Split(index_file.ReadLine, " = ")

                            'max 
                            rackObject(rackNum).max_itemp(findex) = Convert.ToDouble(tokens(1), nfi)
                            rackObject(rackNum).max_itemp(findex) = returntoFah(rackObject(rackNum).max_itemp(findex))

                            tokens = Regex.Split(index_file.ReadLine, " = ")

                            ' average

                            rackObject(rackNum).ave_itemp(findex) = Convert.ToDouble(tokens(1), nfi)
                            rackObject(rackNum).ave_itemp(findex) = returntoFah(rackObject(rackNum).ave_itemp(findex))

                            tokens = Regex.Split(index_file.ReadLine, " = ")

                            ''outlet temp
                            rackObject(rackNum).outlet_temp(findex) = Convert.ToDouble(tokens(1), nfi)
                            rackObject(rackNum).outlet_temp(findex) = returntoFah(rackObject(rackNum).outlet_temp(findex))

                            'Note added
                            index_file.ReadLine()
                        Next
                    Else
                        'rack builder Object
                        Try
                            ' If any exception is raised inside this rack it is passed on to the
                            ' outer handler, which ends the method.
                            Dim iloop As Integer = 0
                            Dim min_temp(), max_temp(), ave_temp(), servin_temp() As Double
                            ' EditBlockModule.Count is a shared module field used here as a
                            ' scratch loop bound. It is overwritten for each position on the next
                            ' line, so other code that reads it sees the last server count set
                            ' here.
                            EditBlockModule.Count = ReturnRackBuildrCount(rackObject(rackNum).name)
                            For findex = 0 To rackObject(rackNum).num - 1
                                EditBlockModule.Count = ReturnServerCount(rackObject(rackNum).name, findex)
                                ' Each array has exactly Count elements, which lets
                                ' ReturnValForRack take index Count - 1 as the largest value after
                                ' sorting.
                                ReDim min_temp(EditBlockModule.Count - 1)
                                ReDim max_temp(EditBlockModule.Count - 1)
                                ReDim ave_temp(EditBlockModule.Count - 1)
                                ReDim servin_temp(EditBlockModule.Count - 1)
                                For iloop = 0 To EditBlockModule.Count - 1
                                    ' A rack builder position takes five lines per server, in the
                                    ' same order as a plain rack position.
                                    tokens = Regex.Split(index_file.ReadLine, " = ")

                                    'min
                                    min_temp(iloop) = Convert.ToDouble(tokens(1), nfi)
                                    min_temp(iloop) = returntoFah(min_temp(iloop))

                                    tokens = Regex.Split(index_file.ReadLine, " = ")

                                    'max 
                                    max_temp(iloop) = Convert.ToDouble(tokens(1), nfi)
                                    max_temp(iloop) = returntoFah(max_temp(iloop))

                                    tokens = Regex.Split(index_file.ReadLine, " = ")

                                    ' average

                                    ave_temp(iloop) = Convert.ToDouble(tokens(1), nfi)
                                    ave_temp(iloop) = returntoFah(ave_temp(iloop))

                                    tokens = Regex.Split(index_file.ReadLine, " = ")

                                    ''outlet temp
                                    servin_temp(iloop) = Convert.ToDouble(tokens(1), nfi)
                                    servin_temp(iloop) = returntoFah(servin_temp(iloop))

                                    'Note added
                                    index_file.ReadLine()
                                Next
                                ' The server readings become one value for the position. For
                                ' example, server mins {68, 65, 70} give 65, maxes {75, 80} give
                                ' 80, and averages {70, 72, 74} give 72. ReturnValForRack sorts
                                ' min_temp and max_temp in place.
                                rackObject(rackNum).min_itemp(findex) = ReturnValForRack(min_temp, 0, EditBlockModule.Count)
                                rackObject(rackNum).max_itemp(findex) = ReturnValForRack(max_temp, 1, EditBlockModule.Count)
                                rackObject(rackNum).ave_itemp(findex) = ReturnValForRack(ave_temp, 2, EditBlockModule.Count)
                                rackObject(rackNum).outlet_temp(findex) = ReturnValForRack(servin_temp, 3, EditBlockModule.Count)
                            Next
                        Catch ex As Exception
                            ' Rethrowing hands the exception to the outer handler, which closes
                            ' the reader, shows the message and returns False.
                            Throw
                        End Try

                    End If
                End If
            Next

            ' The rackrow reader is closed before the flow-rate pass. The same variable is
            ' reopened later for rack-flux.jou.
            index_file.Close()
            'End of server temperature 

            ' flow rate start
            Dim i, j, k As Integer

            ' Each ArrAllRackInfo entry is an object array whose elements are RackBuilderVO items.
            ' Element k supplies the flow rate for position k of the rack whose name matches.
            For i = 0 To ArrAllRackInfo.Count - 1
                Dim obj() As Object = DirectCast((ArrAllRackInfo(i)), Object())
                Dim objRackBuilderVO As New RackBuilderVO()
                If obj IsNot Nothing Then
                    ' Matching starts from the first element's RackUnitName. Once a match is
                    ' found, the held VO becomes obj(k), so later comparisons in these loops use
                    ' that element's name.
                    objRackBuilderVO = DirectCast((obj(0)), RackBuilderVO)
                    For j = 0 To rack_count - 1
                        For k = 0 To obj.Count() - 1
                            If objRackBuilderVO IsNot Nothing Then
                                If objRackBuilderVO.RackUnitName = rackObject(j).name Then
                                    objRackBuilderVO = DirectCast((obj(k)), RackBuilderVO)
                                    Dim ArrServerInfo As ArrayList = objRackBuilderVO.ArrServerInfo
                                    Dim iloop As Integer = 0

                                    ' The server count sizes FlowRate. Only items whose Type is
                                    ' "server" (case-insensitive) are written, so any remaining
                                    ' slots stay 0 and add nothing to the sum.
                                    EditBlockModule.Count = ReturnServerCount(rackObject(j).name, k)
                                    Dim FlowRate(EditBlockModule.Count - 1) As Double
                                    If ArrServerInfo IsNot Nothing Then
                                        For f As Integer = 0 To ArrServerInfo.Count - 1
                                            Dim objServerVO As New ServerVO()
                                            objServerVO = (DirectCast(objRackBuilderVO.ArrServerInfo(f), ServerVO))
                                            If objServerVO.Type.ToString().ToLower() = "server" Then
                                                FlowRate(iloop) = returntoCFM(objServerVO.FlowRate, objServerVO.FlowRateUnit)
                                                iloop += 1
                                            End If
                                        Next

                                    End If
                                    ' IndividualFlag 0 sums the converted flow rates of the
                                    ' servers (ReturnValForRack flag 5). Any other value uses the
                                    ' rack builder's own flow rate. Both paths convert with
                                    ' returntoCFM using the stored unit.
                                    If objRackBuilderVO.IndividualFlag = 0 Then
                                        rackObject(j).flowRate(k) = ReturnValForRack(FlowRate, 5, EditBlockModule.Count)
                                    Else
                                        rackObject(j).flowRate(k) = returntoCFM(objRackBuilderVO.FlowRate, objRackBuilderVO.FlowRateUnit)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next
            ' The return value is ignored, so a missing pp-rack_cutout.jou does not stop loading
            ' heat flux.
            readcc_under_rackdata()

            ' The folder is chosen the same way as for pp-rackrow.jou.
            If (ArrAllParaSim.Count > 0 And ParaSimFlag = 1) Then
                If cmbParaSimForCV.SelectedIndex <> -1 Then
                    Dim trial_num_str As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                    rack_data_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & trial_num_str.ToString & "\rack-flux.jou"

                End If
            Else
                rack_data_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\rack-flux.jou"
            End If


            If System.IO.File.Exists(rack_data_file_path) = False Then
                MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
                Return False
            End If
            index_file = New StreamReader(rack_data_file_path)

            ReDim cri_heat_flux(rack_count)
            For rackNum = 0 To rack_count - 1
                If rackObject(rackNum).flag Then
                    'Read flux Start
                    ReDim rackObject(rackNum).heat_flux(rackObject(rackNum).num)
                    ' A plain rack takes one line per position. The heat-flux value is divided by
                    ' 1000 and rounded to two decimals; for example, 12345.6 is stored as 12.35.
                    If rackObject(rackNum).RackBuilderFlag = 0 Then

                        For findex = 0 To rackObject(rackNum).num - 1
                            tokens = Regex.Split(index_file.ReadLine, " = ")

                            'Heatflux
                            rackObject(rackNum).heat_flux(findex) = Convert.ToDouble(tokens(1), nfi)
                            rackObject(rackNum).heat_flux(findex) = Round(rackObject(rackNum).heat_flux(findex) / 1000, 2)
                        Next
                    Else
                        'rack builder Object

                        Dim temp_heat_flux() As Double
                        For findex = 0 To rackObject(rackNum).num - 1
                            EditBlockModule.Count = ReturnServerCount(rackObject(rackNum).name, findex)
                            ' The array gets Count + 1 elements. The extra last element stays 0,
                            ' so it does not change the sum taken by ReturnValForRack.
                            ReDim temp_heat_flux(EditBlockModule.Count)
                            Dim iloop As Integer
                            'Heatflux
                            For iloop = 0 To EditBlockModule.Count - 1
                                tokens = Regex.Split(index_file.ReadLine, " = ")
                                temp_heat_flux(iloop) = Convert.ToDouble(tokens(1), nfi)
                                temp_heat_flux(iloop) = Round(temp_heat_flux(iloop) / 1000, 2)
                            Next

                            ' Flag 4 adds up the rounded per-server values without dividing. For
                            ' example, 1.25 and 2.5 give 3.75 for the position, and the total is
                            ' not rounded again.
                            rackObject(rackNum).heat_flux(findex) = ReturnValForRack(temp_heat_flux, 4, EditBlockModule.Count)
                        Next

                    End If
                End If
            Next
            index_file.Close()
            Return True
        Catch ex As Exception
            ' The reader is closed whether the failure came from the first file or the second,
            ' because both use this one variable.
            If index_file IsNot Nothing Then index_file.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "CoolSim")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reduces per-server values by flag: 0 gives the minimum, 1 the maximum, 2 and 3 the mean, 4
    ''' and 5 the sum, and any other flag 0.0. count is used as the divisor and as the last index,
    ''' so it must equal the array length for the mean and maximum to be correct.
    ''' </summary>
    Public Function ReturnValForRack(ByVal Values() As Double, ByVal flag As Integer, ByVal count As Integer) As Double
        Dim i As Integer
        If flag = 0 Then 'Min Point temp
            ' Array.Sort reorders the caller's array in place. An empty array makes Values(0)
            ' throw.
            Array.Sort(Values)
            Return Values(0)
        ElseIf flag = 1 Then 'Max Point temp
            Array.Sort(Values)
            ' After an ascending sort, the last element is the largest only when count is the
            ' array length. For example, {80, 75, 78} with count 3 returns 80.
            Return Values(count - 1)
        ElseIf flag = 2 Then 'Average Point temp
            Dim Total As Double = 0.0
            For i = 0 To Values.Count - 1
                Total += Values(i)
            Next
            ' The sum of all elements is divided by count. For example, {70, 72, 74} with count 3
            ' gives 72; an empty array with count 0 gives 0.0 / 0, which is NaN.
            Dim average As Double = Total / count
            Return average

        ElseIf flag = 3 Then 'Outlet temp
            Dim Total As Double = 0.0
            For i = 0 To Values.Count - 1
                Total += Values(i)
            Next
            Dim average As Double = Total / count
            Return average
        ElseIf flag = 4 Then 'heat flux
            Dim Total As Double = 0.0
            For i = 0 To Values.Count - 1
                Total += Values(i)
            Next
            ' For heat flux, the returned "average" is the plain total, with no division.
            Dim average As Double = Total

            Return average
        ElseIf flag = 5 Then 'flow rate
            Dim Total As Double = 0.0
            For i = 0 To Values.Count - 1
                Total += Values(i)
            Next
            Dim average As Double = Total
            Return average
        Else
            ' Any flag outside 0 to 5 returns 0.0.
            Return 0.0
        End If
    End Function
    ''' <summary>
    ''' Sets coolcfm for every cable from two files that are read in parallel by cable order. It
    ''' returns False without a message if either file is missing. There is no Try, so a read or
    ''' parse error reaches the caller and leaves the readers open.
    ''' </summary>
    Public Function readcable_cutoutData() As Boolean


        Dim nfi As New NumberFormatInfo
        nfi.NumberDecimalSeparator = "."

        Dim rack_data_file_path, rack_data_file_path2 As String
        Dim rackNum As Integer
        Dim index_file, index_file2 As StreamReader
        Dim splitRegex As Regex
        Dim tokens2() As String
        Dim tokens() As String
        Dim max_coolcfm() As Double
        Dim min_coolcfm() As Double
        ' The trial folder is chosen exactly as in readRackData.
        If (ArrAllParaSim.Count > 0 And ParaSimFlag = 1) Then
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                Dim trial_num_str As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                rack_data_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & trial_num_str.ToString & "\pp-cutout_in_open.jou"
                rack_data_file_path2 = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & trial_num_str.ToString & "\pp-cutout_in_open2.jou"
            End If
        Else
            rack_data_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\pp-cutout_in_open.jou"
            rack_data_file_path2 = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\pp-cutout_in_open2.jou"
        End If


        ' Or evaluates both existence checks, and the method needs both files.
        If File.Exists(rack_data_file_path) = False Or File.Exists(rack_data_file_path2) = False Then

            Return False

        End If
        index_file = New StreamReader(rack_data_file_path)
        index_file2 = New StreamReader(rack_data_file_path2)

        splitRegex = New Regex(" = ")

        ReDim max_coolcfm(cable_count)
        ReDim min_coolcfm(cable_count)
        For rackNum = 0 To cable_count - 1
            If cableObject(rackNum).flag Then
                ' A flagged cable takes two lines from the second file: the first holds the value
                ' and the second is read and discarded. Unflagged cables take no lines and get 0.
                tokens2 = Regex.Split(index_file2.ReadLine, " = ")
                min_coolcfm(rackNum) = Convert.ToDouble(tokens2(1), nfi)
                tokens2 = Regex.Split(index_file2.ReadLine, " = ")

            Else
                min_coolcfm(rackNum) = 0
            End If

        Next
        For rackNum = 0 To cable_count - 1
            If cableObject(rackNum).flag Then

                tokens = Regex.Split(index_file.ReadLine, " = ")
                ' The first file also takes two lines per flagged cable, and its value is stored
                ' with the sign flipped.
                max_coolcfm(rackNum) = -1 * Convert.ToDouble(tokens(1), nfi)
                tokens = Regex.Split(index_file.ReadLine, " = ")

            Else
                max_coolcfm(rackNum) = 0
            End If

        Next
        For rackNum = 0 To cable_count - 1

            If cableObject(rackNum).flag Then
                ' coolcfm is the second-file value plus the negated first-file value, rounded to
                ' three decimals. For example, 120.5 and 80.25 give 40.25.
                cableObject(rackNum).coolcfm = min_coolcfm(rackNum) + max_coolcfm(rackNum)
                cableObject(rackNum).coolcfm = Round(cableObject(rackNum).coolcfm, 3)
            Else
                cableObject(rackNum).coolcfm = 0
            End If

        Next


        index_file.Close()
        index_file2.Close()
        Return True
    End Function
    ''' <summary>
    ''' Fills cable.coolscfm for racks that are not rack builder racks, from pp-rack_cutout.jou, and
    ''' adds "CABLE CUTOUT" to postObj the first time any cutout is found. It returns False silently
    ''' when the file is missing.
    ''' </summary>
    Public Function readcc_under_rackdata() As Boolean
        Dim nfi As New NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        Dim casd As New ArrayList
        Dim rack_data_file_path As String
        Dim rackNum As Integer
        Dim index_file As StreamReader
        Dim splitRegex As Regex
        Dim tokens2() As String
        Dim tokens, rarr, rarr2 As String()
        Dim max_coolcfm() As Double
        Dim min_coolcfm() As Double

        Dim myarrayn As New ArrayList

        Dim rloop As Integer

        If (ArrAllParaSim.Count > 0 And ParaSimFlag = 1) Then
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                Dim trial_num_str As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                rack_data_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & trial_num_str.ToString & "\pp-rack_cutout.jou"
            End If
        Else
            rack_data_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\pp-rack_cutout.jou"
        End If


        If System.IO.File.Exists(rack_data_file_path) = False Then

            Return False

        End If
        index_file = New StreamReader(rack_data_file_path)


        splitRegex = New Regex(" = ")

        Dim counter As Integer
        ReDim min_coolcfm(1000)
        For rackNum = 0 To rack_count - 1
            If rackObject(rackNum).flag Then
                If rackObject(rackNum).RackBuilderFlag = 0 Then
                    ' The array is sized from cable.num but indexed by rack position, so cable.num
                    ' must be at least the highest position that has a cutout.
                    ReDim rackObject(rackNum).cable.coolscfm(rackObject(rackNum).cable.num)


                    For rloop = 0 To rackObject(rackNum).num - 1


                        ' Only positions whose cable flag is True take lines: one value line, then
                        ' one line that is discarded. Rack builder racks take no lines from this
                        ' file.
                        If rackObject(rackNum).cable.cable(rloop) = True Then
                            ' The Contains check keeps the item from being added more than once
                            ' across racks and calls.
                            If postObj.Items.Contains("CABLE CUTOUT") = False Then
                                postObj.Items.Add("CABLE CUTOUT")
                            End If
                            rarr = Regex.Split(index_file.ReadLine, " = ")
                            rackObject(rackNum).cable.coolscfm(rloop) = Convert.ToDouble(rarr(1), nfi)

                            index_file.ReadLine()
                        End If
                        counter += 1
                    Next
                Else
                    'rack builder 
                End If
            End If
        Next

        Dim castarr As New ArrayList
        counter = 0
        ' A second pass flips the sign of every cutout value read above. For example, a file value
        ' of 35.2 is stored as -35.2.
        For rackNum = 0 To rack_count - 1
            If rackObject(rackNum).flag Then
                For rloop = 0 To rackObject(rackNum).num - 1

                    If rackObject(rackNum).cable.cable(rloop) = True Then

                        rackObject(rackNum).cable.coolscfm(rloop) = -1 * rackObject(rackNum).cable.coolscfm(rloop)
                    End If
                Next
            End If
        Next
        index_file.Close()
        Return True
    End Function
    ''' <summary>
    ''' Fills XDV return temperature, supply temperature, mass rate and flux for supplemental
    ''' coolers from pp-xdvrow.jou and xdv-flux.jou. For a parallel trial, only coolers named in
    ''' that trial's ArrSup list receive values. Returns False on a missing file or any exception.
    ''' </summary>
    Public Function readXDVData() As Boolean

        Dim nfi As New NumberFormatInfo
        nfi.NumberDecimalSeparator = "."
        Dim xdvrow_file_path As String
        Dim inner_i As Integer
        Dim index_file As StreamReader
        Dim splitRegex As Regex
        Dim tokens() As String
        Dim supNum As Integer
        Dim max_coolcfm() As Double
        Dim parasimvo As ParaSimVO

        If (ArrAllParaSim.Count > 0 And ParaSimFlag = 1) Then
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                Dim trial_num_str As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                xdvrow_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & trial_num_str.ToString & "\pp-xdvrow.jou"

            End If
        Else
            xdvrow_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\pp-xdvrow.jou"

        End If

        ' This existence check runs before the Try block, so only the message and False result
        ' apply here.
        If System.IO.File.Exists(xdvrow_file_path) = False Then
            MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
            Return False

        End If

        Try
        index_file = New StreamReader(xdvrow_file_path)
        splitRegex = New Regex(" = ")

        ReDim max_coolcfm(SupCool_count)
        ' A run counts as the baseline when ParaSimFlag is 0 or the selected item is "Trial0". In
        ' that case, every flagged XDV cooler reads its own block of lines.
        If ParaSimFlag = 0 Or cmbParaSimForCV.SelectedItem = "Trial0" Then 'base line simulation consists of paras other than toc 
            For supNum = 0 To SupCool_count - 1
                If SupCoolobject(supNum).flag Then

                    If SupCoolobject(supNum).make = SupCoolList.XDV Then

                        ' Each array gets num + 1 elements, and indexes 0 to num - 1 are filled.
                        ReDim SupCoolobject(supNum).XDV.rtTemp(SupCoolobject(supNum).num)
                        ReDim SupCoolobject(supNum).XDV.spTemp(SupCoolobject(supNum).num)
                        ReDim SupCoolobject(supNum).XDV.mass_rate(SupCoolobject(supNum).num)


                        For inner_i = 0 To SupCoolobject(supNum).num - 1

                            'Return temp
                            tokens = Regex.Split(index_file.ReadLine, " = ")
                            ' Each unit takes four lines: return temperature and supply
                            ' temperature (both passed through returntoFah), one skipped line, and
                            ' the mass rate, which is stored unconverted.
                            SupCoolobject(supNum).XDV.rtTemp(inner_i) = Convert.ToDouble(tokens(1), nfi)
                            SupCoolobject(supNum).XDV.rtTemp(inner_i) = returntoFah(SupCoolobject(supNum).XDV.rtTemp(inner_i))

                            'supply temp
                            tokens = Regex.Split(index_file.ReadLine, " = ")
                            SupCoolobject(supNum).XDV.spTemp(inner_i) = Convert.ToDouble(tokens(1), nfi)
                            SupCoolobject(supNum).XDV.spTemp(inner_i) = returntoFah(SupCoolobject(supNum).XDV.spTemp(inner_i))
                            index_file.ReadLine()
                            tokens = Regex.Split(index_file.ReadLine, " = ")
                            SupCoolobject(supNum).XDV.mass_rate(inner_i) = Convert.ToDouble(tokens(1), nfi)

                        Next
                    End If
                End If
            Next
        Else 'para sim
            Dim counter As Integer
            Dim locparasimvo As New ParaSimVO
            Dim sObj As New ArrayList
            ' The trial number after "Trial" selects ArrAllParaSim(N - 1); for example, "Trial3"
            ' uses index 2. Its ArrSup holds the cooler names used in that trial.
            Dim suptrialnumstr As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)

            Dim tempval As Integer = CInt(suptrialnumstr)
            locparasimvo = ArrAllParaSim(tempval - 1)
            sObj = locparasimvo.ArrSup
            For supNum = 0 To SupCool_count - 1

                For counter = 0 To sObj.Count - 1
                    ' A cooler named in the list reads its data only if it is flagged and an XDV.
                    ' The Exit For then stops the scan for that cooler.
                    If sObj(counter).ToString = SupCoolobject(supNum).name Then

                        If SupCoolobject(supNum).flag Then

                            If SupCoolobject(supNum).make = SupCoolList.XDV Then
                                ReDim SupCoolobject(supNum).XDV.rtTemp(SupCoolobject(supNum).num)
                                ReDim SupCoolobject(supNum).XDV.spTemp(SupCoolobject(supNum).num)
                                ReDim SupCoolobject(supNum).XDV.mass_rate(SupCoolobject(supNum).num)
                                For inner_i = 0 To SupCoolobject(supNum).num - 1

                                    'Return temp
                                    tokens = Regex.Split(index_file.ReadLine, " = ")
                                    SupCoolobject(supNum).XDV.rtTemp(inner_i) = Convert.ToDouble(tokens(1), nfi)
                                    SupCoolobject(supNum).XDV.rtTemp(inner_i) = returntoFah(SupCoolobject(supNum).XDV.rtTemp(inner_i))

                                    'supply temp
                                    tokens = Regex.Split(index_file.ReadLine, " = ")
                                    SupCoolobject(supNum).XDV.spTemp(inner_i) = Convert.ToDouble(tokens(1), nfi)
                                    SupCoolobject(supNum).XDV.spTemp(inner_i) = returntoFah(SupCoolobject(supNum).XDV.spTemp(inner_i))
                                    index_file.ReadLine()
                                    tokens = Regex.Split(index_file.ReadLine, " = ")
                                    SupCoolobject(supNum).XDV.mass_rate(inner_i) = Convert.ToDouble(tokens(1), nfi)

                                Next

                            End If
                        End If
                        Exit For
                    ElseIf counter = sObj.Count - 1 Then

                        ' When the scan reaches the last list entry with no match, the cooler
                        ' still consumes four lines per unit, whatever its flag or make. Its
                        ' values are set to 0, which keeps the following coolers aligned with
                        ' their lines. With an empty ArrSup, no lines are consumed and no arrays
                        ' are reset.
                        ReDim SupCoolobject(supNum).XDV.rtTemp(SupCoolobject(supNum).num)
                        ReDim SupCoolobject(supNum).XDV.spTemp(SupCoolobject(supNum).num)
                        ReDim SupCoolobject(supNum).XDV.mass_rate(SupCoolobject(supNum).num)
                        For inner_i = 0 To SupCoolobject(supNum).num - 1

                            'Return temp
                            tokens = Regex.Split(index_file.ReadLine, " = ")

                            'supply temp
                            tokens = Regex.Split(index_file.ReadLine, " = ")
                            index_file.ReadLine()

                            tokens = Regex.Split(index_file.ReadLine, " = ")
                            SupCoolobject(supNum).XDV.rtTemp(inner_i) = 0
                            SupCoolobject(supNum).XDV.spTemp(inner_i) = 0
                            SupCoolobject(supNum).XDV.mass_rate(inner_i) = 0

                        Next
                    End If
                Next
            Next
        End If
        ' The first reader is closed before the same variable is reused for the flux file.
        index_file.Close()
        If (ArrAllParaSim.Count > 0 And ParaSimFlag = 1) Then
            If cmbParaSimForCV.SelectedIndex <> -1 Then
                Dim trial_num_str As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)
                xdvrow_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\" & SimUserModule.SimName & trial_num_str.ToString & "\xdv-flux.jou"

            End If
        Else
            xdvrow_file_path = SimUserModule.SimLoc & "\" & SimUserModule.SimName & "\xdv-flux.jou"

        End If

        ' A missing flux file returns False after the temperature and mass-rate arrays have
        ' already been filled.
        If System.IO.File.Exists(xdvrow_file_path) = False Then

            MsgBox("File does not exist at the specified path", MsgBoxStyle.Critical, "CoolSim")
            Return False

        End If

        ' The flux file is matched to coolers with the same baseline or trial rule as the first
        ' file, but it takes one line per unit.
        index_file = New StreamReader(xdvrow_file_path)
        If ParaSimFlag = 0 Or cmbParaSimForCV.SelectedItem = "Trial0" Then 'base line simulation..
            For supNum = 0 To SupCool_count - 1
                If SupCoolobject(supNum).flag Then
                    If SupCoolobject(supNum).make = SupCoolList.XDV Then
                        ReDim SupCoolobject(supNum).XDV.flux(SupCoolobject(supNum).num)

                        For inner_i = 0 To SupCoolobject(supNum).num - 1

                            'heatflux
                            tokens = Regex.Split(index_file.ReadLine, " = ")
                            SupCoolobject(supNum).XDV.flux(inner_i) = Convert.ToDouble(tokens(1), nfi)
                            ' Flux is divided by 1000, made positive and rounded to two decimals;
                            ' for example, -2500 becomes 2.5.
                            SupCoolobject(supNum).XDV.flux(inner_i) = Math.Abs(SupCoolobject(supNum).XDV.flux(inner_i) / 1000)
                            SupCoolobject(supNum).XDV.flux(inner_i) = Round(SupCoolobject(supNum).XDV.flux(inner_i), 2)
                        Next
                    End If
                End If
            Next

        Else

            Dim counter As Integer
            Dim locparasimvo As New ParaSimVO
            Dim sObj As New ArrayList
            ' The trial lookup repeats the one used for the first file.
            Dim suptrialnumstr As String = cmbParaSimForCV.SelectedItem.ToString.Substring(5, cmbParaSimForCV.SelectedItem.ToString.Length - 5)

            Dim tempval As Integer = CInt(suptrialnumstr)
            locparasimvo = ArrAllParaSim(tempval - 1)
            sObj = locparasimvo.ArrSup
            For supNum = 0 To SupCool_count - 1

                For counter = 0 To sObj.Count - 1
                    If sObj(counter).ToString = SupCoolobject(supNum).name Then

                        If SupCoolobject(supNum).flag Then
                            If SupCoolobject(supNum).make = SupCoolList.XDV Then
                                ReDim SupCoolobject(supNum).XDV.flux(SupCoolobject(supNum).num)

                                For inner_i = 0 To SupCoolobject(supNum).num - 1

                                    'heatflux
                                    tokens = Regex.Split(index_file.ReadLine, " = ")
                                    SupCoolobject(supNum).XDV.flux(inner_i) = Convert.ToDouble(tokens(1), nfi)
                                    SupCoolobject(supNum).XDV.flux(inner_i) = Math.Abs(SupCoolobject(supNum).XDV.flux(inner_i) / 1000)
                                    SupCoolobject(supNum).XDV.flux(inner_i) = Round(SupCoolobject(supNum).XDV.flux(inner_i), 2)
                                Next
                            End If
                        End If
                        Exit For
                    ElseIf counter = sObj.Count - 1 Then
                        ' An unmatched cooler consumes one line per unit and gets a flux of 0,
                        ' which keeps the following coolers aligned.
                        ReDim SupCoolobject(supNum).XDV.flux(SupCoolobject(supNum).num)

                        For inner_i = 0 To SupCoolobject(supNum).num - 1

                            'heatflux
                            tokens = Regex.Split(index_file.ReadLine, " = ")
                            SupCoolobject(supNum).XDV.flux(inner_i) = 0
                        Next
                    End If
                Next
            Next
        End If
        index_file.Close()
        Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "CoolSim")
            Return False
        Finally
            ' Finally runs after both Return statements. It closes whichever reader the variable
            ' holds at that point, including one that has already been closed.
            If index_file IsNot Nothing Then index_file.Close()
        End Try
    End Function

End Class 'MainWindow
