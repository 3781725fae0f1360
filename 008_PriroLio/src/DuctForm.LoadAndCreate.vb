' DuctForm's half that loads existing ducts and creates new ones, working on a private copy
' (DuctInfo) of the ducts passed in and the inline crack list passed in. On load it fills the
' crack list view and the duct list, then selects the first duct. Create checks the name and crack
' count, calls FilterInlineCRACs and appends a new MainDuctVO to DuctInfo and lstDuct, keeping
' both in the same order. SetDefaultToMainDuct and SetDefaultToSubDuct derive starting geometry
' from objDuct's CRACs. All results are stored in cmbUnit's selected unit index.
Partial Public Class DuctForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created empty on first read, so the getter never returns Nothing. Assigning Nothing is
    ''' allowed; the next read replaces it with a new empty list.
    ''' </summary>
    Public Property ArrAllDuctInfo() As ArrayList
        Get
            If m_ArrAllDuctInfo Is Nothing Then
                m_ArrAllDuctInfo = New ArrayList
            End If

            Return m_ArrAllDuctInfo
        End Get
        Set(ByVal value As ArrayList)
            m_ArrAllDuctInfo = value
        End Set
    End Property

    Public Property ArrAllTFCrackInfo() As ArrayList
        Get
            If m_ArrAllTFCrackInfo Is Nothing Then
                m_ArrAllTFCrackInfo = New ArrayList
            End If

            Return m_ArrAllTFCrackInfo
        End Get
        Set(ByVal value As ArrayList)
            m_ArrAllTFCrackInfo = value
        End Set
    End Property

    Public Property ArrInlineCrackInfo() As ArrayList
        Get
            If m_ArrInlineCrackInfo Is Nothing Then
                m_ArrInlineCrackInfo = New ArrayList
            End If

            Return m_ArrInlineCrackInfo
        End Get
        Set(ByVal value As ArrayList)
            m_ArrInlineCrackInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Stored only; nothing in this file reads it.
    ''' </summary>
    Public Property frm() As Form
        Get
            Return m_frm
        End Get
        Set(ByVal value As Form)
            m_frm = value
        End Set
    End Property
    Private Sub DuctForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' A new ArrayList holding the same duct objects, so adding a duct here leaves
            ' ArrAllDuctInfo unchanged, but edits to a duct object show through both lists.
            DuctInfo = New ArrayList(ArrAllDuctInfo)

            ' This check runs before SetDefault clears lstDuct, so it sees the list as the form
            ' opened it.
            If lstDuct.Items.Count = 0 Then

                DisableInput()

            End If
            ' Loadflag is 1 while defaults and crack names load and while the selections are set,
            ' and 0 while lstDuct is refilled.
            Loadflag = 1

            SetDefault()
            ShowAllCracks()
            Loadflag = 0
            lstDuct.Items.Clear()
            If DuctInfo.Count > 0 Then
                Dim i As Integer
                ' lstDuct is filled in DuctInfo order, so a list index matches the DuctInfo index
                ' of the same duct.
                For i = 0 To DuctInfo.Count - 1
                    objDuct = DuctInfo(i)
                    lstDuct.Items.Add(objDuct.Name)
                Next

            End If
            Loadflag = 1
            If lstDuct.Items.Count > 0 Then
                lstDuct.SelectedIndex = 0
                ' The same unit index is applied whether or not a duct got selected.
                cmbUnit.SelectedIndex = ldUnit
            Else
                cmbUnit.SelectedIndex = ldUnit
            End If
            Loadflag = 0


        Catch ex As Exception
        End Try


    End Sub
    Private Sub DisableInput()
        grbDuctSpeci.Enabled = False

    End Sub
    Private Sub EnableInput()
        grbDuctSpeci.Enabled = True

    End Sub
    Private Sub SetDefault()
        lstCrack.Items.Clear()
        lstDuct.Items.Clear()
        cmbMainDir.SelectedIndex = -1
        ' Records the current unit index before other code changes cmbUnit; DuctForm_Load sets it
        ' to ldUnit only after this.
        OldUnit = cmbUnit.SelectedIndex
        DGVMainDuct.Columns(0).ReadOnly = True
        DGVSubDuct.Columns(0).ReadOnly = True
    End Sub
    Private Sub ShowAllCracks()
        lstCrack.Items.Clear()
        Dim i As Integer
        ' Each element is cast to InlineCrackInfoVO; only its CrackName goes to the list view, and
        ' the names are then sorted.
        For i = 0 To ArrAllTFCrackInfo.Count - 1
            Dim ObjInlineCRACInfo As New InlineCrackInfoVO
            Dim r As New DataGridViewRow
            ObjInlineCRACInfo = ArrAllTFCrackInfo(i)
            lstCrack.Items.Add(ObjInlineCRACInfo.CrackName)
        Next
        lstCrack.Sort()
        ' With more than three cracks the first column is fixed at 149 pixels wide.
        If ArrAllTFCrackInfo.Count > 3 Then
            lstCrack.Columns(0).Width = 149
        End If

    End Sub
    Private Sub ShowDuctNames()
        lstDuct.Items.Clear()
        If DuctInfo.Count > 0 Then
            Dim i As Integer
            For i = 0 To DuctInfo.Count - 1
                objDuct = DuctInfo(i)
                lstDuct.Items.Add(objDuct.Name)
            Next

        End If
        If lstDuct.Items.Count > 0 Then
            lstDuct.SelectedIndex = 0

        End If

    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click

        Try

            ' Checks run in order: at least two cracks listed, a non-empty name, then a name not
            ' already in lstDuct. Each failure shows its own message.
            If lstCrack.Items.Count > 1 Then
                If txtDuctName.Text <> "" Then
                    If Not lstDuct.Items.Contains(txtDuctName.Text) Then
                        ' CreateFlag is 1 only during this call. The crack count is tested again
                        ' afterwards, so the filter can leave the list empty.
                        CreateFlag = 1
                        FilterInlineCRACs()
                        CreateFlag = 0
                        If lstCrack.Items.Count > 0 Then
                            lstDuct.Items.Add(txtDuctName.Text)
                            EnableInput()
                            objDuct = New MainDuctVO
                            objDuct.Name = txtDuctName.Text
                            ' Added to lstDuct and DuctInfo together so their indexes stay
                            ' aligned; selecting the new name then makes it the current duct.
                            DuctInfo.Add(objDuct)
                            lstDuct.SelectedItem = CType(txtDuctName.Text.ToString, String)
                            cmbMainDir.SelectedIndex = 0
                            lstCrack.Enabled = True
                            ' The first crack is selected, focused and scrolled into view so the
                            ' user starts picking from the top of the list.
                            lstCrack.Items(0).Selected = True
                            lstCrack.Items(0).Focused = True

                            lstCrack.Items(0).EnsureVisible()

                            lstCrack.FullRowSelect = True
                            lstCrack.Focus()

                        Else

                            MsgBox(" No Inline CRACs available ", MsgBoxStyle.Information, "CoolSim")

                        End If
                    Else
                        MsgBox(txtDuctName.Text & " already exists! Please specify different Name", MsgBoxStyle.Information, "CoolSim")
                        txtDuctName.Focus()
                    End If
                Else
                    MsgBox("Please enter Proper Duct Name", MsgBoxStyle.Information, "CoolSim")
                    txtDuctName.Focus()
                End If
            Else
                MsgBox("Atleast two Inline CRACs are required to form the Duct", MsgBoxStyle.Information, "CoolSim")
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' The X and Z branches differ only in the axis and dimension used for start and length. The
    ''' length is converted from its old unit before each unit field is set to cmbUnit's index, so
    ''' each value ends up matching its unit. A direction other than X or Z changes nothing.
    ''' </summary>
    Private Sub SetDefaultToMainDuct(ByRef TempDuct As MainDuctVO)

        Dim HoriVal As Double
        Dim WidVal As Double
        If cmbMainDir.SelectedItem = "X" Then


            TempDuct.StartX = returnUsingUnit(returntofeetindex(objDuct.FirstCRAC.StartX, objDuct.FirstCRAC.UnitX), cmbUnit.SelectedIndex)

            TempDuct.StartXUnit = cmbUnit.SelectedIndex

            HoriVal = ReturnMaxHghAndWid(TempDuct, 1)

            TempDuct.StartY = returnUsingUnit(returntofeetindex(HoriVal, 0), cmbUnit.SelectedIndex)
            TempDuct.StartYUnit = cmbUnit.SelectedIndex

            WidVal = ReturnMaxHghAndWid(TempDuct, 2)

            TempDuct.MainDuctWid = returnUsingUnit(returntofeetindex(WidVal, 0), cmbUnit.SelectedIndex)

            TempDuct.WidUnit = cmbUnit.SelectedIndex

            ' Span from the first CRAC's start to the far end of the last one: first at 10, last
            ' at 30 with length 4, gives 30 + 4 - 10 = 24.
            TempDuct.MainDuctLen = objDuct.LasttCRAC.StartX + objDuct.LasttCRAC.Length - objDuct.FirstCRAC.StartX

            ' TempDuct.LenUnit still holds the previous unit here; it is overwritten only on the
            ' next line.
            TempDuct.MainDuctLen = returnUsingUnit(returntofeetindex(TempDuct.MainDuctLen, TempDuct.LenUnit), cmbUnit.SelectedIndex)
            TempDuct.LenUnit = cmbUnit.SelectedIndex
            ' The height is the fixed value 2 passed straight to returnUsingUnit, not a value
            ' derived from the CRACs.
            TempDuct.MainDuctHgh = returnUsingUnit(2, cmbUnit.SelectedIndex)
            TempDuct.HghUnit = cmbUnit.SelectedIndex

            ' A span of zero or less is shown and stored as 0.
            If TempDuct.MainDuctLen > 0 Then
                txtMainLength.Text = TempDuct.MainDuctLen
            Else
                txtMainLength.Text = 0
                TempDuct.MainDuctLen = 0
            End If

            txtMainWidth.Text = objDuct.MainDuctWid
            txtMainHeight.Text = objDuct.MainDuctHgh
            txtStartXforMain.Text = objDuct.StartX
            txtStartYforMain.Text = objDuct.StartY

        End If

        If cmbMainDir.SelectedItem = "Z" Then


            TempDuct.StartX = returnUsingUnit(returntofeetindex(objDuct.FirstCRAC.StartZ, objDuct.FirstCRAC.UnitZ), cmbUnit.SelectedIndex)
            TempDuct.StartXUnit = cmbUnit.SelectedIndex
            HoriVal = ReturnMaxHghAndWid(TempDuct, 1)
            TempDuct.StartY = returnUsingUnit(returntofeetindex(HoriVal, 0), cmbUnit.SelectedIndex)
            TempDuct.StartYUnit = cmbUnit.SelectedIndex
            WidVal = ReturnMaxHghAndWid(TempDuct, 2)

            TempDuct.MainDuctWid = returnUsingUnit(returntofeetindex(WidVal, 0), cmbUnit.SelectedIndex)

            TempDuct.WidUnit = cmbUnit.SelectedIndex

            ' In Z the span runs along StartZ and uses the last CRAC's Width instead of Length.
            TempDuct.MainDuctLen = objDuct.LasttCRAC.StartZ + objDuct.LasttCRAC.Width - objDuct.FirstCRAC.StartZ
            TempDuct.MainDuctLen = returnUsingUnit(returntofeetindex(TempDuct.MainDuctLen, TempDuct.LenUnit), cmbUnit.SelectedIndex)
            TempDuct.LenUnit = cmbUnit.SelectedIndex
            TempDuct.MainDuctHgh = returnUsingUnit(2, cmbUnit.SelectedIndex)
            TempDuct.HghUnit = cmbUnit.SelectedIndex

            If objDuct.MainDuctLen > 0 Then
                txtMainLength.Text = objDuct.MainDuctLen
            Else

                txtMainLength.Text = 0
            End If
            txtMainWidth.Text = objDuct.MainDuctWid
            txtMainHeight.Text = objDuct.MainDuctHgh
            txtStartXforMain.Text = objDuct.StartX
            txtStartYforMain.Text = objDuct.StartY

        End If

    End Sub

    ''' <summary>
    ''' Flag 1 takes each crack's height. Flag 2 takes its width for X and its length for Z. Each is
    ''' passed through returntofeetindex with its own unit index, and the largest is returned.
    ''' MaxNum starts at 0, so an empty list or all-negative values give 0. For heights 1.5, 3 and 2
    ''' the result is 3. Nothing entries are skipped.
    ''' </summary>
    Private Function ReturnMaxHghAndWid(ByRef TempDuct As MainDuctVO, ByVal flag As Integer) As Double

        Dim i As Integer
        Dim MinNum As Double = 0
        Dim MaxNum As Double = 0
        Dim ReturnVal As Double
        Dim tempNum As Double
        Try
            For i = 0 To TempDuct.ArrInlineCrackInfo.Count - 1
                Dim ObjInline As InlineCrackInfoVO
                ObjInline = TempDuct.ArrInlineCrackInfo(i)
                If Not ObjInline Is Nothing Then
                    If flag = 1 Then
                        tempNum = returntofeetindex(ObjInline.Height, ObjInline.HUnit)

                    ElseIf flag = 2 Then
                        ' If the direction is neither X nor Z, tempNum keeps the previous crack's
                        ' value.
                        If cmbMainDir.SelectedItem = "X" Then
                            tempNum = returntofeetindex(ObjInline.Width, ObjInline.WUnit)

                        ElseIf cmbMainDir.SelectedItem = "Z" Then
                            tempNum = returntofeetindex(ObjInline.Length, ObjInline.LUnit)

                        End If
                    End If
                    If tempNum > MaxNum Then
                        MaxNum = tempNum
                    End If

                    If tempNum < MinNum Then
                        MinNum = tempNum
                    End If

                End If

            Next

            ReturnVal = MaxNum


        Catch ex As Exception

        End Try
        Return ReturnVal

    End Function


    ''' <summary>
    ''' The sub-duct takes objDuct's StartY and height with their units, so it starts level with the
    ''' main duct and equals its height. Its width is fixed at 4 with unit index 0.
    ''' </summary>
    Private Sub SetDefaultToSubDuct(ByRef TempSubDuct As SubDuctVO)

        TempSubDuct.StartY = objDuct.StartY
        TempSubDuct.StartYUnit = objDuct.StartYUnit

        TempSubDuct.Width = 4
        TempSubDuct.WidUnit = 0
        TempSubDuct.Height = objDuct.MainDuctHgh
        TempSubDuct.HghUnit = objDuct.HghUnit

    End Sub


    ''' <summary>
    ''' Each KeyPress handler casts the sender to TextBox and passes it and the event to
    ''' KeyPressforLength; any exception is shown in a message box.
    ''' </summary>
    Private Sub txtMainLength_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMainLength.KeyPress
        Try
            Dim txtMain As TextBox
            txtMain = CType(sender, TextBox)
            KeyPressforLength(txtMain, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub txtMainWidth_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMainWidth.KeyPress
        Try
            Dim txtMain As TextBox
            txtMain = CType(sender, TextBox)
            KeyPressforLength(txtMain, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub txtMainHeight_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMainHeight.KeyPress
        Try
            Dim txtMain As TextBox
            txtMain = CType(sender, TextBox)
            KeyPressforLength(txtMain, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub txtStartXforMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStartXforMain.KeyPress
        Try
            Dim txtMain As TextBox
            txtMain = CType(sender, TextBox)
            KeyPressforLength(txtMain, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The sub-duct length box uses the same KeyPressforLength check as the main duct boxes.
    ''' </summary>
    Private Sub txtSubDuctLen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSubDuctLen.KeyPress
        Try
            Dim txtLen As TextBox
            txtLen = CType(sender, TextBox)
            KeyPressforLength(txtLen, e)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


End Class
