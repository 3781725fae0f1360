' Fills the duct dialog from the current main duct and sub duct objects, lists and validates the
' inline CRACs a duct runs between, and on Apply writes the edited values back before handing the
' duct list to the main window. DisplayMainDuct must run before DisplaySubDuct, because the sub
' duct count is read from the text box it fills. LoadInlineCRACs or FilterInlineCRACs fills the
' checked CRAC list. Apply calls CheckForCrackSelect and then SelectInlineCRACs, which sorts the
' checked CRACs along the duct axis and sets FirstCRAC and LastCRAC, the values
' OutOfRoomCheckForSubDuct reads. Lengths are converted to feet by returntofeetindex, keyed by the
' unit combo index.
Imports System.Drawing
Imports System.Data.SqlClient
Imports Welvoro.MAPIDB
Imports PriroLio.Modulus
Imports System.Math
Imports System.Data.OleDb
Imports PriroLio.Commodity
Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

    ''/////// DUCT VARIABLES//////////////
    ''/////////////////////////////////////////////

    Private Sub DisplayMainDuct()
        ' Any exception here, including non-numeric count text, is shown in a message box and the
        ' rest of the fill is skipped.
        Try

            ' The guard tests DuctInfo, but the fields are read from objDuct, so objDuct must
            ' already be set when this runs.
            If Not DuctInfo Is Nothing Then


                txtMainLength.Text = objDuct.MainDuctLen
                txtMainWidth.Text = objDuct.MainDuctWid
                txtMainHeight.Text = objDuct.MainDuctHgh
                txtStartXforMain.Text = objDuct.StartX
                txtStartYforMain.Text = objDuct.StartY
                txtDiffOnMainDuct.Text = objDuct.DiffuserCountOnMain
                txtSubDUctCount.Text = objDuct.SubDuct_Count

                ' An empty stored direction falls back to the first combo entry.
                If objDuct.Direction <> "" Then
                    cmbMainDir.SelectedItem = objDuct.Direction
                Else
                    cmbMainDir.SelectedIndex = 0
                End If

                DiffFlag = 1

                Dim Countondiff As Integer = CInt(txtDiffOnMainDuct.Text)
                Dim ArrDiif As New ArrayList

                ArrDiif = objDuct.ArrDiffOnMain
                ' BindGrid draws one grid row for each diffuser in the count and trims the stored
                ' list to that count. Assigning the result back keeps objDuct on the trimmed list.
                ' Example: a count of 2 with three stored diffusers leaves two.
                objDuct.ArrDiffOnMain = BindGrid(txtDiffOnMainDuct.Text, ArrDiif, DGVMainDuct)



            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The count comes from txtSubDUctCount, which DisplayMainDuct fills. CInt throws on blank or
    ''' non-numeric text, and nothing in this method catches it.
    ''' </summary>
    Private Sub DisplaySubDuct(ByVal TempobjSubDuct As SubDuctVO)

        objSubDuct = TempobjSubDuct
        If Not objSubDuct Is Nothing Then

            txtSubDuctLen.Text = objSubDuct.Length
            txtSubDuctHgh.Text = objSubDuct.Height
            txtSubDuctWid.Text = objSubDuct.Width
            txtStartXOfSubDuct.Text = objSubDuct.StartX
            txtStartYOfSubDuct.Text = objSubDuct.StartY
            DiffFlag = 1
            txtDiffOnSub.Text = objSubDuct.NoOfDiffusers


            If objSubDuct.Direction <> "" Then
                cmbSubDuctDir.SelectedItem = objSubDuct.Direction
            Else
                cmbSubDuctDir.SelectedIndex = 0
            End If

            Dim i As Integer
            Dim totSubDuct As Integer = CInt(txtSubDUctCount.Text)
            Me.Top = 0
            ' Only when ChangeUnitFlag is 0 are the first totSubDuct entries of objDuct.ArrSubDuct
            ' appended to ArrSubDuct and named SubDuct 1, SubDuct 2 and so on in cmbSubDuct.
            ' Neither list is cleared first. The loop reuses objSubDuct, so afterwards it holds
            ' the last sub duct, not the one passed in.
            If ChangeUnitFlag = 0 Then
                For i = 0 To totSubDuct - 1
                    objSubDuct = New SubDuctVO
                    objSubDuct = objDuct.ArrSubDuct(i)
                    ArrSubDuct.Add(objSubDuct)
                    Dim SUBDCT As String = "SubDuct " + (i + 1).ToString

                    cmbSubDuct.Items.Add(SUBDCT)
                Next
            End If


            ' Setting the index to -1 first makes the move to 0 a real change, so
            ' SelectedIndexChanged fires even if 0 was already selected. Loadflag is 1 only while
            ' that change runs. A count of zero or less skips this.
            If Not totSubDuct <= 0 Then
                Loadflag = 1
                cmbSubDuct.SelectedIndex = -1
                cmbSubDuct.SelectedIndex = 0
                Loadflag = 0

            End If
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds lstCrack from every CRAC whose DuctFlag is not 1, adds this duct's own CRACs, sorts
    ''' the list and checks the duct's CRACs so the current selection shows. Nothing happens unless
    ''' both objDuct and its CRAC list exist.
    ''' </summary>
    Private Sub LoadInlineCRACs()
        If Not objDuct Is Nothing Then
            If Not objDuct.ArrInlineCrackInfo Is Nothing Then
                ArrInlineCrackInfo = objDuct.ArrInlineCrackInfo
                lstCrack.Items.Clear()
                Dim i, k As Integer
                Dim objRoom As New InlineCrackInfoVO
                If Not ArrAllTFCrackInfo Is Nothing Then
                    lstCrack.Items.Clear()
                    For i = 0 To ArrAllTFCrackInfo.Count - 1
                        objRoom = ArrAllTFCrackInfo.Item(i)
                        If Not objRoom Is Nothing Then
                            ' Apply sets DuctFlag to 1 on CRACs already used by a duct, so only
                            ' free CRACs are listed here. The duct's own CRACs are added by the
                            ' next loop.
                            If objRoom.DuctFlag <> 1 Then
                                lstCrack.Items.Add(objRoom.CrackName)
                            End If
                        End If
                    Next
                End If

                For k = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                    Dim objInlineCrackInfoVO As New InlineCrackInfoVO
                    objInlineCrackInfoVO = ArrInlineCrackInfo(k)
                    lstCrack.Items.Add(objInlineCrackInfoVO.CrackName)
                Next
                lstCrack.Sort()
                ' Matching is by name text: the first list item with that name is checked and the
                ' inner loop stops, so a later item with the same name stays unchecked.
                For k = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                    Dim objInlineCrackInfoVO As New InlineCrackInfoVO
                    objInlineCrackInfoVO = ArrInlineCrackInfo(k)
                    For i = 0 To lstCrack.Items.Count - 1
                        If objInlineCrackInfoVO.CrackName = lstCrack.Items(i).Text Then
                            lstCrack.Items(i).Checked = True
                            Exit For
                        End If
                    Next
                Next
                lstCrack.Sort()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same free-CRAC filter as the first half of LoadInlineCRACs, without adding or
    ''' checking the duct's own CRACs. The list is cleared only when ArrAllTFCrackInfo exists.
    ''' </summary>
    Private Sub FilterInlineCRACs()
        Dim i As Integer
        Dim objRoom As New InlineCrackInfoVO
        If Not ArrAllTFCrackInfo Is Nothing Then
            lstCrack.Items.Clear()
            For i = 0 To ArrAllTFCrackInfo.Count - 1
                objRoom = ArrAllTFCrackInfo.Item(i)
                If Not objRoom Is Nothing Then
                    If objRoom.DuctFlag <> 1 Then
                        lstCrack.Items.Add(objRoom.CrackName)
                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Counts the checked items in lstCrack. Fewer than two shows a message and gives False; two or
    ''' more gives True. An exception ends the function without a Return, which yields False.
    ''' </summary>
    Public Function CheckForCrackSelect() As Boolean
        Dim Islstcraczero As Boolean
        Islstcraczero = True
        Dim totSelectedCrack As Integer = 0
        Try

            Dim i As Integer
            For i = 0 To lstCrack.Items.Count - 1
                If lstCrack.Items(i).Checked Then
                    totSelectedCrack = totSelectedCrack + 1
                End If
            Next
            If totSelectedCrack < 2 Then
                MsgBox("Please Select atleast two Inline CRAC's")
                Islstcraczero = False
                Return Islstcraczero
            End If
            Return Islstcraczero
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Room size comes from the first entry of ArrAllTFCrackInfo, so that list needs at least one
    ''' item. Along X, the length in feet may not exceed RoomLen minus the start. For example, a 30
    ''' ft room with a 10 ft start and a 25 ft length gives 25 &gt; 20 and is refused. Along Z,
    ''' RoomWid is the limit instead. An empty length box passes.
    ''' </summary>
    Public Function OutOfRoomCheckForMainDuct() As Boolean
        Dim lenthval As Double
        Dim OutofRoomCheckFlag As Boolean = True
        Dim firstCRACInfpVO As New InlineCrackInfoVO
        firstCRACInfpVO = ArrAllTFCrackInfo(0)
        'dont allow to drop main duct outside the room aug 24
        If Not txtMainLength.Text = "" Then
            If cmbMainDir.SelectedItem = "X" Then
                ' The length and start boxes are both converted with the unit combo's index, so
                ' they are read in that one unit. Non-numeric text throws when converted to
                ' Double.
                lenthval = returntofeetindex(txtMainLength.Text, cmbUnit.SelectedIndex)
                If lenthval > firstCRACInfpVO.RoomLen - returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex) Then
                    MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                    OutofRoomCheckFlag = False
                    Return OutofRoomCheckFlag
                End If
            End If
            If cmbMainDir.SelectedItem = "Z" Then
                lenthval = returntofeetindex(txtMainLength.Text, cmbUnit.SelectedIndex)
                If lenthval > firstCRACInfpVO.RoomWid - returntofeetindex(txtStartXforMain.Text, cmbUnit.SelectedIndex) Then
                    MsgBox("MainDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                    OutofRoomCheckFlag = False
                    Return OutofRoomCheckFlag
                End If
            End If
        End If
        Return OutofRoomCheckFlag
    End Function

    ''' <summary>
    ''' SubDuctlen is compared with feet values as given, with no unit conversion. The sub duct runs
    ''' across the main direction from FirstCRAC. With the main duct along X, it must fit in RoomWid
    ''' minus FirstCRAC's Z start; along Z, in RoomLen minus its X start. FirstCRAC must already be
    ''' set by SelectInlineCRACs or CheckForInlineCRAC.
    ''' </summary>
    Public Function OutOfRoomCheckForSubDuct(SubDuctlen As String) As Boolean
        Dim lenthval As Double
        Dim OutofRoomCheckFlag As Boolean = True
        Dim firstCRACInfpVO As New InlineCrackInfoVO
        firstCRACInfpVO = ArrAllTFCrackInfo(0)
        'dont allow to drop sub duct outside the room aug 24
        If Not SubDuctlen = "" Then
            If cmbMainDir.SelectedItem = "X" Then
                lenthval = CDbl(SubDuctlen)
                If lenthval > firstCRACInfpVO.RoomWid - returntofeetindex(FirstCRAC.StartZ, FirstCRAC.UnitZ) Then
                    MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                    OutofRoomCheckFlag = False
                    Return OutofRoomCheckFlag
                End If
            End If
            If cmbMainDir.SelectedItem = "Z" Then
                lenthval = CDbl(SubDuctlen)
                If lenthval > firstCRACInfpVO.RoomLen - returntofeetindex(FirstCRAC.StartX, FirstCRAC.UnitX) Then
                    MsgBox("SubDuct outside the room is not allowed", MsgBoxStyle.Information, "CoolSim")
                    OutofRoomCheckFlag = False
                    Return OutofRoomCheckFlag
                End If
            End If
        End If
        Return OutofRoomCheckFlag
    End Function


    '---------------------check for inline crac-------------------aug 20
    Public Function CheckForInlineCRAC() As Boolean
        Dim InlineCrackFlag As Boolean = True
        Dim i, k, counter As Integer
        Dim counter1 As Integer = 0
        Dim InlineCrackAllInfo As InlineCrackInfoVO
        ArrInlineCrackInfo = New ArrayList()
        Dim SelCRACinfoX As New InlineCrackInfoVO
        SelCRACinfoX = ArrAllTFCrackInfo(0)


        ' Min and max both start from the first CRAC in ArrAllTFCrackInfo, checked or not. A
        ' checked CRAC therefore becomes FirstCRAC only if its start is at or below that value,
        ' and LastCRAC only if at or above it. Because of ElseIf, one CRAC never sets both in a
        ' pass. Example along X: with the first listed CRAC at 5 ft and checked CRACs at 3 and 12
        ' ft, 3 becomes FirstCRAC and 12 becomes LastCRAC.
        If cmbMainDir.SelectedItem = "X" Then
            MinVal = returntofeetindex(SelCRACinfoX.StartX, SelCRACinfoX.UnitX)
        Else
            MinVal = returntofeetindex(SelCRACinfoX.StartZ, SelCRACinfoX.UnitZ)
        End If
        MaxVal = MinVal

        For k = 0 To lstCrack.Items.Count - 1
            If lstCrack.Items(k).Checked = True Then
                For i = 0 To ArrAllTFCrackInfo.Count - 1
                    InlineCrackAllInfo = ArrAllTFCrackInfo(i)

                    If lstCrack.Items(k).Text() = InlineCrackAllInfo.CrackName Then
                        InlineCrackAllInfo.Selected = 1
                        ArrInlineCrackInfo.Add(InlineCrackAllInfo)
                        If cmbMainDir.SelectedItem = "X" Then
                            If MinVal >= returntofeetindex(InlineCrackAllInfo.StartX, InlineCrackAllInfo.UnitX) Then
                                MinVal = returntofeetindex(InlineCrackAllInfo.StartX, InlineCrackAllInfo.UnitX)
                                FirstCRAC = InlineCrackAllInfo
                            ElseIf MaxVal <= returntofeetindex(InlineCrackAllInfo.StartX, InlineCrackAllInfo.UnitX) Then
                                MaxVal = returntofeetindex(InlineCrackAllInfo.StartX, InlineCrackAllInfo.UnitX)
                                LastCRAC = InlineCrackAllInfo
                            End If
                        Else
                            If MinVal >= returntofeetindex(InlineCrackAllInfo.StartZ, InlineCrackAllInfo.UnitZ) Then
                                MinVal = returntofeetindex(InlineCrackAllInfo.StartZ, InlineCrackAllInfo.UnitZ)
                                FirstCRAC = InlineCrackAllInfo
                            ElseIf MaxVal <= returntofeetindex(InlineCrackAllInfo.StartZ, InlineCrackAllInfo.UnitZ) Then
                                MaxVal = returntofeetindex(InlineCrackAllInfo.StartZ, InlineCrackAllInfo.UnitZ)
                                LastCRAC = InlineCrackAllInfo
                            End If
                        End If
                        counter1 = counter1 + 1
                        Exit For
                    End If
                Next
            End If
        Next
        ' This test walks objDuct.ArrInlineCrackInfo, the list SelectInlineCRACs stores. Each
        ' CRAC's cross coordinate in feet, rounded to one decimal, must equal the first one's: Z
        ' for an X duct, X for a Z duct. Example: 10.04 ft rounds to 10.0 and matches 10.0, while
        ' 10.06 rounds to 10.1 and fails.
        If Not objDuct.ArrInlineCrackInfo Is Nothing Then
            For counter = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                Dim firstI As New InlineCrackInfoVO
                firstI = objDuct.ArrInlineCrackInfo(0)
                InlineCrackAllInfo = objDuct.ArrInlineCrackInfo(counter)
                If cmbMainDir.SelectedItem = "X" Then
                    If Not Math.Round(returntofeetindex(firstI.StartZ, firstI.UnitZ), 1) = Math.Round(returntofeetindex(InlineCrackAllInfo.StartZ, InlineCrackAllInfo.UnitZ), 1) Then
                        InlineCrackFlag = False
                        MsgBox("selected CRACs are not Inline ", MsgBoxStyle.Information, "CoolSim")
                        Return InlineCrackFlag
                    End If
                End If

                If cmbMainDir.SelectedItem = "Z" Then
                    If Not Math.Round(returntofeetindex(firstI.StartX, firstI.UnitX), 1) = Math.Round(returntofeetindex(InlineCrackAllInfo.StartX, InlineCrackAllInfo.UnitX), 1) Then
                        InlineCrackFlag = False
                        MsgBox("selected CRACs are not Inline ", MsgBoxStyle.Information, "CoolSim")
                        Return InlineCrackFlag
                    End If
                End If
            Next
        End If
        Return InlineCrackFlag
    End Function
    ''' <summary>
    ''' Collects the checked CRACs in list order, stores that list on objDuct, then sorts it in
    ''' place by start along the main direction: X start for X, Z start otherwise. The nested loop
    ''' swaps whenever an earlier entry lies further along, so locations 10, 4, 7 become 4, 10, 7
    ''' and then 4, 7, 10. objDuct holds this same ArrayList, so its CRAC list ends up sorted too.
    ''' </summary>
    Public Sub SelectInlineCRACs()
        Dim InlineCrackFlag As Boolean = True
        Dim i, k, counter As Integer
        Dim counter1 As Integer = 0
        If Not objDuct Is Nothing Then

            Dim sortedCRACList As New ArrayList
            For k = 0 To lstCrack.Items.Count - 1
                If lstCrack.Items(k).Checked = True Then
                    For i = 0 To ArrAllTFCrackInfo.Count - 1
                        Dim InlineCrackAllInfo As New InlineCrackInfoVO
                        InlineCrackAllInfo = ArrAllTFCrackInfo(i)
                        ' Every CRAC whose name matches is added, so repeated names add each copy.
                        If lstCrack.Items(k).Text() = InlineCrackAllInfo.CrackName Then
                            sortedCRACList.Add(InlineCrackAllInfo)
                        End If
                    Next
                End If
            Next
            objDuct.ArrInlineCrackInfo = sortedCRACList

            Dim selCRACi, selCRACj As New InlineCrackInfoVO
            Dim firstCRACloc, secondCRACloc As Double


            For i = 0 To sortedCRACList.Count - 1
                For k = i + 1 To sortedCRACList.Count - 1
                    selCRACj = sortedCRACList(k)
                    selCRACi = sortedCRACList(i)

                    If cmbMainDir.SelectedItem = "X" Then
                        firstCRACloc = returntofeetindex(selCRACi.StartX, selCRACi.UnitX)
                        secondCRACloc = returntofeetindex(selCRACj.StartX, selCRACj.UnitX)
                    Else
                        firstCRACloc = returntofeetindex(selCRACi.StartZ, selCRACi.UnitZ)
                        secondCRACloc = returntofeetindex(selCRACj.StartZ, selCRACj.UnitZ)
                    End If
                    If firstCRACloc > secondCRACloc Then
                        sortedCRACList(k) = selCRACi
                        sortedCRACList(i) = selCRACj
                    Else
                        sortedCRACList(k) = selCRACj
                        sortedCRACList(i) = selCRACi
                    End If
                Next
            Next
            ' The first sorted CRAC gets Frist 1 and the last gets Frist 9, both on objDuct and on
            ' the form's FirstCRAC and LastCRAC. A single CRAC is both first and last. With none
            ' checked, the earlier values stay.
            If sortedCRACList.Count > 1 Then

                objDuct.FirstCRAC = sortedCRACList(0)
                FirstCRAC = sortedCRACList(0)
                objDuct.FirstCRAC.Frist = 1
                objDuct.LasttCRAC = sortedCRACList(sortedCRACList.Count - 1)
                LastCRAC = sortedCRACList(sortedCRACList.Count - 1)
                objDuct.LasttCRAC.Frist = 9
            ElseIf sortedCRACList.Count = 1 Then
                objDuct.FirstCRAC = sortedCRACList(0)
                FirstCRAC = sortedCRACList(0)
                objDuct.FirstCRAC.Frist = 1
                objDuct.LasttCRAC = sortedCRACList(0)
                LastCRAC = sortedCRACList(0)
                objDuct.LasttCRAC.Frist = 9
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts a value in a unit named by text to feet: 36 inch gives 3, and 1 m gives about
    ''' 3.281. Any other unit text falls through every branch and returns 0, the default Double.
    ''' </summary>
    Public Function returnToFeet(ByVal var As Double, ByVal str As String) As Double
        If str = "feet" Then
            Return var
        ElseIf str = "inch" Then
            Return var / 12
        ElseIf str = "cm" Then
            Return var / 30.48
        ElseIf str = "mm" Then
            Return var / 304.8
        ElseIf str = "m" Then
            Return var / 0.3048
        End If
    End Function

    ''' <summary>
    ''' Performs the same conversion keyed by the unit combo index: 0 feet, 1 inches, 2 metres, 3
    ''' centimetres, 4 millimetres. For example, 24 at index 1 gives 2 ft and 1000 at index 4 gives
    ''' about 3.281. An index outside 0 to 5 returns 0.
    ''' </summary>
    Public Function returntofeetindex(ByVal val As Double, ByVal id As Int32) As Double
        If id = 0 Then
            Return val
        ElseIf id = 1 Then
            Return val / 12
        ElseIf id = 2 Then
            Return val / 0.3048
        ElseIf id = 3 Then
            Return val / 30.48
        ElseIf id = 4 Then
            Return val / 304.8
        ElseIf id = 5 Then
            ' Index 5 multiplies val by RackBuilderForm.Usize and 25.4, adds 150, rounds to a
            ' whole number and divides by 304.8. Example: val 2 with Usize 2 gives 101.6, then
            ' 251.6, rounded to 252, which is about 0.827 ft.
            Return Math.Round((val * RackBuilderForm.Usize * 25.4 + 150)) / 304.8
        End If
    End Function


    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
        Try
            ' With no ducts in lstDuct, the else branch passes DuctInfo straight to the main
            ' window, regenerates and closes.
            If lstDuct.Items.Count > 0 Then
                Dim j As Integer = 0
                Dim m As Integer = 0
                Dim counter As Integer = 0
                Dim Islstcraczero As Boolean = True
                Dim SubDct As New SubDuctVO
                Dim ArrSubduct As New ArrayList
                ' At least two CRACs must be checked. SelectInlineCRACs then sorts them and sets
                ' FirstCRAC and LastCRAC, which are copied onto objDuct below.
                Islstcraczero = CheckForCrackSelect()
                If Not Islstcraczero Then Exit Sub
                SelectInlineCRACs()
                If j = 0 Then

                    objDuct.Name = lstDuct.SelectedItem
                    objDuct.MainDuctLen = txtMainLength.Text

                    ' Every size and start is stored with the same unit index from cmbUnit, so all
                    ' the boxes are taken to be in that one unit.
                    objDuct.LenUnit = cmbUnit.SelectedIndex
                    objDuct.MainDuctHgh = txtMainHeight.Text

                    objDuct.HghUnit = cmbUnit.SelectedIndex
                    objDuct.MainDuctWid = txtMainWidth.Text

                    objDuct.WidUnit = cmbUnit.SelectedIndex
                    objDuct.Direction = cmbMainDir.SelectedItem
                    objDuct.DiffuserCountOnMain = txtDiffOnMainDuct.Text
                    objDuct.SubDuct_Count = txtSubDUctCount.Text

                    objDuct.StartX = txtStartXforMain.Text
                    objDuct.StartXUnit = cmbUnit.SelectedIndex


                    objDuct.StartY = txtStartYforMain.Text
                    objDuct.StartYUnit = cmbUnit.SelectedIndex


                    objDuct.FirstCRAC = FirstCRAC
                    objDuct.LasttCRAC = LastCRAC

                    Dim Arrdiffnominfo As New ArrayList
                    Dim diff As DiffuserVO
                    ' The main diffuser list is rebuilt from the grid rather than edited. Each row
                    ' gives a name of "MainDiff " plus its number cell, a start X, a length and a
                    ' width, all tagged with the current unit index.
                    For Each thismainductrow As DataGridViewRow In DGVMainDuct.Rows

                        diff = New DiffuserVO
                        diff.Name = "MainDiff " & thismainductrow.Cells(0).Value.ToString
                        diff.StartX = thismainductrow.Cells(1).Value
                        diff.XUnit = cmbUnit.SelectedIndex
                        diff.Length = thismainductrow.Cells(2).Value
                        diff.LenUnit = cmbUnit.SelectedIndex
                        diff.Width = thismainductrow.Cells(3).Value
                        diff.WidUnit = cmbUnit.SelectedIndex

                        Arrdiffnominfo.Add(diff)
                    Next

                    objDuct.ArrDiffOnMain = Arrdiffnominfo

                    ' The sub duct shown in cmbSubDuct is saved before the checks so they see its
                    ' edits.
                    SaveCurrentSubDuct(cmbSubDuct.SelectedIndex)
                    'START16_NEW
                    Islstcraczero = CheckForZeroLenght(mainDuct, SubDuct)

                    If Not Islstcraczero Then Exit Sub
                    '''/////////////////////////////////////////////////////////
                    If Not AtListOneDiff(objDuct) Then
                        Exit Sub
                    End If
                    '/////////////////////////////////////////////////////////////////////////
                    Dim i As Integer
                    For i = 0 To DuctInfo.Count - 1
                        Dim DuctInfo1 As New MainDuctVO
                        DuctInfo1 = DuctInfo(i)
                        Dim isValid As Boolean = FinalCheck(DuctInfo1)
                        If Not isValid Then
                            Exit Sub
                        End If
                    Next
                    'END 16_NEW

                    objDuct.DuctFlag = 1
                    ' Each of the duct's CRACs is marked DuctFlag 1, which keeps it out of the
                    ' free list in LoadInlineCRACs and FilterInlineCRACs. The first and last,
                    ' matched by name, get Frist 1 and 9.
                    For counter = 0 To objDuct.ArrInlineCrackInfo.Count - 1
                        Dim InlineCrackAllInfo As New InlineCrackInfoVO
                        InlineCrackAllInfo = objDuct.ArrInlineCrackInfo(counter)
                        If objDuct.FirstCRAC.CrackName = InlineCrackAllInfo.CrackName Then
                            InlineCrackAllInfo.Frist = 1
                        End If
                        If objDuct.LasttCRAC.CrackName = InlineCrackAllInfo.CrackName Then
                            InlineCrackAllInfo.Frist = 9
                        End If
                        InlineCrackAllInfo.DuctFlag = 1
                    Next
                    ' The position where the name matches in ArrAllDuctInfo is the slot
                    ' overwritten in DuctInfo, so both lists must keep the same order.
                    For i = 0 To ArrAllDuctInfo.Count - 1
                        Dim objDuctinfoVO As New MainDuctVO

                        objDuctinfoVO = ArrAllDuctInfo(i)
                        If objDuct.Name = objDuctinfoVO.Name Then
                            DuctInfo(i) = objDuct
                            Exit For
                        End If
                    Next

                    Dim fr As New MainWindow()
                    fr = frm
                    ' Nothing further happens unless dis_mode1 is 0. With dis_mode2 also 0, the
                    ' ducts go to the main window, which regenerates them, and the form closes.
                    If dis_mode1 = 0 Then
                        If dis_mode2 = 0 Then
                            fr.ArrAllDuctInfo = DuctInfo
                            fr.GenrateDuctAll()
                            Me.Close()
                        Else
                            ' Otherwise the user is asked whether to save. OK clears SimName and
                            ' SimLoc, runs the main window's Save As and shows the room edit tab;
                            ' the form stays open on this path.
                            Dim result1 As Integer = MsgBox("The model is modified, do you want to save the new model?", MsgBoxStyle.OkCancel, "CoolSim")
                            If result1 = MsgBoxResult.Ok Then
                                dis_mode2 = 2
                                dis_mode1 = 1
                                Dim dd As String = SimName
                                fr.DesignSurface1.SelectedObject = Nothing
                                SimName = ""
                                SimLoc = ""
                                fr.saveAsMenu_Click(sender, e)
                                fr.DesignSurface1.SelectedObject = fr.roomGraphicobject
                                fr.editCrackTabControl.Visible = False
                                fr.editblockTabControl.Visible = False
                                fr.editbaffleTabControl.Visible = False
                                fr.editTileTabControl.Visible = False
                                fr.editRackTabControl.Visible = False
                                fr.editCableTabcontrol.Visible = False
                                fr.editRoomTabControl.Visible = True
                                fr.editroomupdate()
                                fr.editPanel.Visible = False
                                ' If Save As leaves a SimName different from the one before, both
                                ' mode flags return to 0 and the name and location are cleared
                                ' again. If the name is unchanged, the flags stay at 2 and 1.
                                Dim dd1 As String = SimName
                                If dd <> dd1 Then
                                    dis_mode2 = 0
                                    dis_mode1 = 0
                                    SimName = ""
                                    SimLoc = ""
                                End If
                            Else
                                ' Cancel returns the main window to the room tab and closes the
                                ' form without passing the ducts or regenerating.
                                fr.DesignSurface1.SelectedObject = fr.roomGraphicobject

                                fr.editCrackTabControl.Visible = False
                                fr.editblockTabControl.Visible = False
                                fr.editbaffleTabControl.Visible = False
                                fr.editTileTabControl.Visible = False
                                fr.editRackTabControl.Visible = False
                                fr.editCableTabcontrol.Visible = False
                                fr.editRoomTabControl.Visible = True
                                fr.editroomupdate()
                                Me.Close()
                            End If
                        End If
                    End If
                End If
            Else

                Dim fr As New MainWindow()
                fr = frm
                fr.ArrAllDuctInfo = DuctInfo
                fr.GenrateDuctAll()
                Me.Close()

            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Sub
    ''//////////////////////////19-Jan Clear Diffusers in New Data Grid View////////////////////
    '//////////////////////////////////////////////////////////////////////////////////////////////////
    Public Function BindGrid(ByVal Count As Integer, ByVal ArrDiff As ArrayList, ByVal DGV As DataGridView) As ArrayList
        ' Binding an empty table and then clearing DataSource leaves the grid unbound, because
        ' rows can be added directly only to an unbound DataGridView.
        Dim dt As New DataTable
        DGV.DataSource = dt
        DGV.DataSource = Nothing
        DGV.Refresh()
        Dim i As Integer
        For i = 0 To Count - 1
            Dim dr As New DataGridViewRow
            DGV.Rows.Add(dr)
            ' Row i is read back by index, which is the added row only when the grid had no rows
            ' beforehand.
            dr = DGV.Rows.Item(i)
            dr.Cells(0).Value = i + 1
            dr.Cells(1).Value = 0
            dr.Cells(2).Value = 0
            dr.Cells(3).Value = 0
        Next i
        If Not ArrDiff Is Nothing Then
            For i = 0 To ArrDiff.Count - 1
                Dim dif As New DiffuserVO
                If i < Count Then
                    dif = ArrDiff(i)
                    Dim dr As New DataGridViewRow
                    dr = DGV.Rows(i)
                    dr.Cells(0).Value = i + 1
                    dr.Cells(1).Value = dif.StartX
                    dr.Cells(2).Value = dif.Length
                    dr.Cells(3).Value = dif.Width

                End If
            Next
            ' RemoveAt on the last element runs once for each stored diffuser beyond Count. The
            ' list object itself is changed, so the caller's list shrinks even without using the
            ' return value.
            For i = Count To ArrDiff.Count - 1
                ArrDiff.RemoveAt(ArrDiff.Count - 1)
            Next i
        End If
        DGV.RefreshEdit()
        Return ArrDiff
    End Function


#Region "AUG 20"
    Private Sub txtDiffOnSub_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDiffOnSub.Leave

    End Sub


#End Region
End Class
