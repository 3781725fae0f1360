''' <summary>
''' Shows an assessment result list, exports it as an HTML file, opens detail tables for CRAC units,
''' racks and PDUs, and switches between parallel-simulation trials. The caller sets MainForm and
''' fills the per-equipment ArrayLists and unit strings through the properties; the detail handler
''' later reads them by index. Within each equipment group the lists are parallel, so index i of
''' every list describes the same unit. Picking a trial writes ParaCnt on the main window and clicks
''' its checkDataCenter button. Clicking a "View ... Details" row builds a ListView from the stored
''' lists and shows it in one detail window found by the name dtlTARForm.
''' </summary>
Public Class AssessmentReportForm
    ''' <summary>
    ''' Detail window found through Application.OpenForms or newly created by the MouseUp handler;
    ''' it holds only the ListView built for the latest click.
    ''' </summary>
    Private dtlForm As Form
    ''' <summary>
    ''' Main window, used by the Load and trial handlers; if it is not set, their Catch blocks hide
    ''' the resulting exception.
    ''' </summary>
    Private m_MainForm As MainWindow
    ''' <summary>
    ''' CRAC columns, parallel by index: the name list sets the row count, and each other list is
    ''' read at the same index, so each must hold at least as many entries. Values are compared with
    ''' 0 and passed to Math.Round, so they are expected to be numeric.
    ''' </summary>
    Private m_TARCrackName As ArrayList
    Private m_TARCrackCoolingCap As ArrayList
    Private m_TARCrackTempDrop As ArrayList
    Private m_TARCrackPerfData As ArrayList
    Private m_TARCrackSupTemp As ArrayList
    Private m_TARCrackFlowrate As ArrayList

    ''' <summary>
    ''' Rack columns follow the same parallel-index rule, with the name list driving the loop.
    ''' </summary>
    Private m_TARRackName As ArrayList
    Private m_TARRackHeatload As ArrayList
    Private m_TARRackTemprise As ArrayList
    Private m_TARRackFlowrate As ArrayList

    ''' <summary>
    ''' PDU columns follow the same parallel-index rule, with the name list driving the loop.
    ''' </summary>
    Private m_TARPDUname As ArrayList
    Private m_TARPDUHeatload As ArrayList
    Private m_TARPDUFlowrate As ArrayList

    ''' <summary>
    ''' Unit labels placed in parentheses in the detail column headers; for example, a CCUnit of
    ''' "kW" gives the header "Cooling Capacity (kW)".
    ''' </summary>
    Private m_HLUnit As String
    Private m_TMUnit As String
    Private m_CCUnit As String
    Private m_FRUnit As String

    Public Property MainForm() As MainWindow
        Get
            Return m_MainForm
        End Get
        Set(ByVal Value As MainWindow)
            m_MainForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters store the caller's ArrayList reference, so changes the caller makes to that list
    ''' afterwards appear in the next detail table built.
    ''' </summary>
    Public Property TARCrackName() As ArrayList
        Get
            Return m_TARCrackName
        End Get
        Set(ByVal Value As ArrayList)
            m_TARCrackName = Value
        End Set
    End Property

    Public Property TARCrackCoolingCap() As ArrayList
        Get
            Return m_TARCrackCoolingCap
        End Get
        Set(ByVal Value As ArrayList)
            m_TARCrackCoolingCap = Value
        End Set
    End Property

    Public Property TARCrackTempDrop() As ArrayList
        Get
            Return m_TARCrackTempDrop
        End Get
        Set(ByVal Value As ArrayList)
            m_TARCrackTempDrop = Value
        End Set
    End Property

    Public Property TARCrackPerfData() As ArrayList
        Get
            Return m_TARCrackPerfData
        End Get
        Set(ByVal Value As ArrayList)
            m_TARCrackPerfData = Value
        End Set
    End Property

    Public Property TARCrackSupTemp() As ArrayList
        Get
            Return m_TARCrackSupTemp
        End Get
        Set(ByVal Value As ArrayList)
            m_TARCrackSupTemp = Value
        End Set
    End Property

    Public Property TARCrackFlowrate() As ArrayList
        Get
            Return m_TARCrackFlowrate
        End Get
        Set(ByVal Value As ArrayList)
            m_TARCrackFlowrate = Value
        End Set
    End Property

    Public Property TARRackName() As ArrayList
        Get
            Return m_TARRackName
        End Get
        Set(ByVal Value As ArrayList)
            m_TARRackName = Value
        End Set
    End Property

    Public Property TARRackHeatload() As ArrayList
        Get
            Return m_TARRackHeatload
        End Get
        Set(ByVal Value As ArrayList)
            m_TARRackHeatload = Value
        End Set
    End Property

    Public Property TARRackTemprise() As ArrayList
        Get
            Return m_TARRackTemprise
        End Get
        Set(ByVal Value As ArrayList)
            m_TARRackTemprise = Value
        End Set
    End Property

    Public Property TARRackFlowrate() As ArrayList
        Get
            Return m_TARRackFlowrate
        End Get
        Set(ByVal Value As ArrayList)
            m_TARRackFlowrate = Value
        End Set
    End Property

    Public Property TARPDUname() As ArrayList
        Get
            Return m_TARPDUname
        End Get
        Set(ByVal Value As ArrayList)
            m_TARPDUname = Value
        End Set
    End Property

    Public Property TARPDUHeatload() As ArrayList
        Get
            Return m_TARPDUHeatload
        End Get
        Set(ByVal Value As ArrayList)
            m_TARPDUHeatload = Value
        End Set
    End Property

    Public Property TARPDUFlowrate() As ArrayList
        Get
            Return m_TARPDUFlowrate
        End Get
        Set(ByVal Value As ArrayList)
            m_TARPDUFlowrate = Value
        End Set
    End Property

    ''' <summary>
    ''' Heat-load unit, used by the rack and PDU heat-load columns.
    ''' </summary>
    Public Property HLUnit() As String
        Get
            Return m_HLUnit
        End Get
        Set(ByVal Value As String)
            m_HLUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Temperature unit, used by the CRAC drop and supply columns and the rack rise column.
    ''' </summary>
    Public Property TMUnit() As String
        Get
            Return m_TMUnit
        End Get
        Set(ByVal Value As String)
            m_TMUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Cooling unit, used by both the CRAC capacity column and the CRAC performance column.
    ''' </summary>
    Public Property CCUnit() As String
        Get
            Return m_CCUnit
        End Get
        Set(ByVal Value As String)
            m_CCUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Flow-rate unit, shared by all three detail tables.
    ''' </summary>
    Public Property FRUnit() As String
        Get
            Return m_FRUnit
        End Get
        Set(ByVal Value As String)
            m_FRUnit = Value
        End Set
    End Property


    Private Sub closeBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeBttn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the rows of intersectList into an HTML table in a file the user picks; nothing is
    ''' written if the dialog is cancelled.
    ''' </summary>
    Private Sub SaveBttn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBttn.Click
        Dim openDtDlg As SaveFileDialog
        openDtDlg = New SaveFileDialog
        ' The dialog starts in the process's current working directory, not the application
        ' folder.
        openDtDlg.InitialDirectory = System.IO.Directory.GetCurrentDirectory()
        openDtDlg.Filter = "html files(*.html)|*.html"
        openDtDlg.DefaultExt = "Assesment file"

        If openDtDlg.ShowDialog() = DialogResult.OK Then

            Dim fileName As String = openDtDlg.FileName
            ' FileMode.Create overwrites an existing file of the same name. Opening is outside the
            ' Try below, so an I/O error here propagates out of the click.
            Dim resultFile As New System.IO.FileStream(fileName, System.IO.FileMode.Create)
            Dim resultWriter As New System.IO.StreamWriter(resultFile)
            ' The Try covers all writing: any error is shown in a message box, and Finally closes
            ' the writer, which also flushes and closes the FileStream underneath.
            Try

            resultWriter.WriteLine(" <!DOCTYPE HTML PUBLIC ""-//W3C//DTD HTML 4.0//EN"">")
            resultWriter.WriteLine("<html>")
            resultWriter.WriteLine("<head>")

            resultWriter.WriteLine("<title>CoolSim Data Center Assessment Report</title> ")
            resultWriter.WriteLine(" <body>")

            resultWriter.WriteLine("<hr> ")
            resultWriter.WriteLine("<div style=""text-align: left;"">")

            resultWriter.WriteLine("<h1> <font size=5 color=""#000099"">CoolSim Data Center Assessment Report")
            ' The image source is built from AppDirModule.AppDir, so the saved page points at the
            ' icon by its local path instead of embedding it.
            resultWriter.WriteLine("</font> <img alt="""" src=""" + AppDirModule.AppDir + "\CoolSim_Files\Icon\CoolSim48.bmp""style=""width: 48px; height: 48px;"" align=""right""></div>      </h1>")

            resultWriter.WriteLine("<div style=""text-align: left;"">")

            resultWriter.WriteLine("<h1> <font size=5 color=""#000099"">Copyright (c) 2008, Northwind Simulation Ltd.")
            resultWriter.WriteLine("</font> </div>      </h1>")

            resultWriter.WriteLine("<hr width=""100%"">")

            resultWriter.WriteLine("<table>")

            Dim i As Integer
            ' Each row falls into one of three cases: skipped, section heading, or label and value
            ' pair.
            For i = 0 To intersectList.Items.Count - 1
                ' This branch is empty, so rows whose text equals one of these four strings are
                ' left out of the file.
                If intersectList.Items(i).Text = "CooSim Data Center Assessment Report" Or intersectList.Items(i).Text = "View CRAC Details" Or intersectList.Items(i).Text = "View Rack Details" Or intersectList.Items(i).Text = "View PDU Details" Then
                ElseIf intersectList.Items(i).Text = "Specifications" Or intersectList.Items(i).Text = "Airflow Assessment" Or intersectList.Items(i).Text = "Thermal Assessment" Then
                    ' Section headings are written as a single bold blue cell with no surrounding
                    ' tr element.
                    resultWriter.WriteLine("<td width=400 valign=""center""align=""left"">")

                    resultWriter.WriteLine("<font size=5.0 color=""#000099""><small> <b>" + intersectList.Items(i).Text + " </b></small></font>")

                    resultWriter.WriteLine("</td>")

                Else
                    ' Any other row becomes a two-cell table row: the label cell, then the value
                    ' from subitem 1.
                    resultWriter.WriteLine("<tr>")

                    resultWriter.WriteLine("<td width=400 valign=""center""align=""left"">")
                    ' Labels reading "WARNING" or empty labels are coloured red; every other label
                    ' is black.
                    If intersectList.Items(i).Text = "WARNING" Then
                        resultWriter.WriteLine("<font size=4.0 color=""#ff0000""><small> " + intersectList.Items(i).Text + " </small></font>")
                    Else
                        If intersectList.Items(i).Text = "" Then
                            resultWriter.WriteLine("<font size=4.0 color=""#ff0000""><small> " + intersectList.Items(i).Text + " </small></font>")
                        Else
                            resultWriter.WriteLine("<font size=4.0 color=""#000000""><small> " + intersectList.Items(i).Text + " </small></font>")
                        End If
                    End If
                    resultWriter.WriteLine("</td>")

                    resultWriter.WriteLine("<td valign=""center""align=""left"">")
                    ' The value cell uses the same colour rule as its label, so a warning row's
                    ' text is red in both cells.
                    If intersectList.Items(i).Text = "WARNING" Then
                        resultWriter.WriteLine(" <font size=4.0 color=""#ff0000""><small>")
                    Else
                        If intersectList.Items(i).Text = "" Then
                            resultWriter.WriteLine(" <font size=4.0 color=""#ff0000""><small>")
                        Else
                            resultWriter.WriteLine(" <font size=4.0 color=""#000000""><small>")
                        End If
                    End If

                    ' A row in this branch with fewer than two subitems throws here; the Catch
                    ' reports it and the file keeps only what was written before.
                    resultWriter.WriteLine(intersectList.Items(i).SubItems(1).Text)
                    resultWriter.WriteLine("</small></font><br>")

                    resultWriter.WriteLine()

                    resultWriter.WriteLine("</td></tr>")
                End If
            Next

            resultWriter.WriteLine("</table>")

            resultWriter.WriteLine("<hr width=""100%"">")
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                resultWriter.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Fills the trial selector only when ParaSimFlag is 1 and at least one parallel simulation is
    ''' stored. "Trial0" stands for the base case, followed by one entry for each element of
    ''' ArrAllParaSim; a count of 2 gives Trial0, Trial1 and Trial2.
    ''' </summary>
    Private Sub Form26_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim i As Integer = 0
            If m_MainForm.ParaSimFlag = 1 And m_MainForm.ArrAllParaSim.Count > 0 Then
                cmbParaSim.Items.Clear()
                cmbParaSim.Items.Add("Trial0")
                For i = 0 To m_MainForm.ArrAllParaSim.Count - 1
                    cmbParaSim.Items.Add("Trial" + (i + 1).ToString())
                Next i
                If cmbParaSim.Items.Count > 0 Then
                    ' Setting SelectedIndex raises SelectedIndexChanged, so a form loaded with
                    ' trials at once runs the main window's check with ParaCnt set to -1.
                    cmbParaSim.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps the selected combo index to ParaCnt: index 0 gives -1 for the base case, and index k
    ''' gives k - 1, the position in ArrAllParaSim. For example, Trial2 at index 2 sets ParaCnt to
    ''' 1. PerformClick then runs the main window's checkDataCenter handler.
    ''' </summary>
    Private Sub cmbParaSim_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbParaSim.SelectedIndexChanged
        Try
            ' The index is -1 when no item is selected, for example while the items are being
            ' cleared during Load; nothing runs in that case.
            If cmbParaSim.SelectedIndex = -1 Then
                Exit Sub
            Else
                If cmbParaSim.SelectedIndex <> 0 Then
                    m_MainForm.ParaCnt = cmbParaSim.SelectedIndex - 1
                    m_MainForm.checkDataCenter.PerformClick()
                Else
                    m_MainForm.ParaCnt = -1
                    m_MainForm.checkDataCenter.PerformClick()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' When the mouse is released over the result list, this scans for the first selected row that
    ''' is a CRAC, rack or PDU detail link. It builds a new ListView for that row and shows it in
    ''' the detail window.
    ''' </summary>
    Private Sub intersectList_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles intersectList.MouseUp
        Try
            Dim i As Integer
            Dim flag As Integer = 0
            Dim Item As New ListViewItem
            Dim dtlName As String = ""
            ' The bold font is the list's own font, which the column headers use; each data row is
            ' set to the regular font.
            Dim boldFont As New Font(Me.Font, FontStyle.Bold)
            Dim normalFont As New Font(Me.Font, FontStyle.Regular)
            Dim DtlList As New ListView
            DtlList.View = View.Details
            DtlList.GridLines = True
            DtlList.BackColor = System.Drawing.Color.FromArgb(212, 208, 200)
            DtlList.HideSelection = True
            DtlList.FullRowSelect = False
            DtlList.HeaderStyle = ColumnHeaderStyle.Clickable
            DtlList.Font = boldFont
            Dim n As Integer = 0

            ' The flag stays 0 for selected rows that are not detail links, so the scan moves on
            ' to later rows until one matches.
            For n = 0 To intersectList.Items.Count - 1

                If intersectList.Items(n).Selected Then
                    If intersectList.Items(n).SubItems(0).Text = "View CRAC Details" Then
                        DtlList.Columns.Add("Name", 110, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Cooling Capacity (" & CCUnit & ")", 160, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Temperature Drop (" & TMUnit & ")", 140, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Performance Data (" & CCUnit & ")", 160, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Supply Temperature(" & TMUnit & ")", 140, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Flow Rate (" & FRUnit & ")", 130, HorizontalAlignment.Center)
                        ' Rows are built only when the capacity list has entries. The loop bound
                        ' comes from the name list, so the other five CRAC lists must be at least
                        ' that long.
                        If Not m_TARCrackName Is Nothing And m_TARCrackCoolingCap.Count > 0 Then
                            For i = 0 To m_TARCrackName.Count - 1
                                Item = New ListViewItem
                                Item.Font = normalFont
                                Item.Text = m_TARCrackName.Item(i).ToString()


                                ' A zero value is shown as "-" in place of 0. Capacity is rounded
                                ' to 2 decimals, so 12.3456 shows as 12.35; the other CRAC values
                                ' are shown as stored.
                                If Not m_TARCrackCoolingCap.Item(i) = 0 Then
                                    Item.SubItems.Add(Math.Round(m_TARCrackCoolingCap.Item(i), 2).ToString())
                                Else
                                    Item.SubItems.Add("-")
                                End If
                                If Not m_TARCrackTempDrop.Item(i) = 0 Then
                                    Item.SubItems.Add(m_TARCrackTempDrop.Item(i).ToString())
                                Else
                                    Item.SubItems.Add("-")
                                End If
                                If Not m_TARCrackPerfData.Item(i) = 0 Then
                                    Item.SubItems.Add(m_TARCrackPerfData.Item(i).ToString())
                                Else
                                    Item.SubItems.Add("-")
                                End If
                                If Not m_TARCrackSupTemp.Item(i) = 0 Then
                                    Item.SubItems.Add(m_TARCrackSupTemp.Item(i).ToString())
                                Else
                                    Item.SubItems.Add("-")
                                End If
                                If Not m_TARCrackFlowrate.Item(i) = 0 Then
                                    Item.SubItems.Add(m_TARCrackFlowrate.Item(i).ToString())
                                Else
                                    Item.SubItems.Add("-")
                                End If
                                DtlList.Items.Add(Item)
                            Next i

                        End If
                        ' The flag is set even when no data rows were added, so the window still
                        ' opens with headers only.
                        flag = 1
                        dtlName = "CRAC Details"
                    End If
                    If intersectList.Items(n).SubItems(0).Text = "View Rack Details" Then
                        DtlList.Columns.Add("Name", 110, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Heat Load (" & HLUnit & ")", 130, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Avg Temperature Rise (" & TMUnit & ")", 160, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Flow Rate (" & FRUnit & ")", 130, HorizontalAlignment.Center)
                        ' Rows are built only when the heat-load list has entries, using the name
                        ' list's count.
                        If Not m_TARRackName Is Nothing And m_TARRackHeatload.Count > 0 Then
                            For i = 0 To m_TARRackName.Count - 1
                                Item = New ListViewItem
                                Item.Font = normalFont
                                Item.Text = m_TARRackName.Item(i).ToString()

                                ' Heat load is rounded to 2 decimals and temperature rise to 3, so
                                ' 4.56789 shows as 4.568. Zero values in either column show "-".
                                If Not m_TARRackHeatload.Item(i) = 0 Then
                                    Item.SubItems.Add(Math.Round(m_TARRackHeatload.Item(i), 2).ToString())
                                Else
                                    Item.SubItems.Add("-")
                                End If

                                If Not m_TARRackTemprise.Item(i) = 0 Then
                                    Item.SubItems.Add(Math.Round(m_TARRackTemprise.Item(i), 3).ToString())
                                Else
                                    Item.SubItems.Add("-")
                                End If

                                ' Flow rate is written as stored, with no rounding and no "-" in
                                ' place of zero.
                                Item.SubItems.Add(m_TARRackFlowrate.Item(i).ToString())
                                DtlList.Items.Add(Item)
                            Next i

                        End If
                        flag = 1
                        dtlName = "RACK Details"
                    End If
                    If intersectList.Items(n).SubItems(0).Text = "View PDU Details" Then
                        DtlList.Columns.Add("Name", 110, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Heat Load (" & HLUnit & ")", 200, HorizontalAlignment.Center)
                        DtlList.Columns.Add("Flow Rate (" & FRUnit & ")", 215, HorizontalAlignment.Center)
                        If Not m_TARPDUname Is Nothing And m_TARPDUHeatload.Count > 0 Then
                            For i = 0 To m_TARPDUname.Count - 1
                                Item = New ListViewItem
                                Item.Font = normalFont
                                Item.Text = m_TARPDUname.Item(i).ToString()

                                ' PDU heat load is rounded to 2 decimals with no zero
                                ' substitution, so a zero load shows as 0.
                                Item.SubItems.Add(Math.Round(m_TARPDUHeatload.Item(i), 2).ToString())
                                Item.SubItems.Add(m_TARPDUFlowrate.Item(i).ToString())
                                DtlList.Items.Add(Item)
                            Next i

                        End If
                        flag = 1
                        dtlName = "PDU Details"
                    End If
                End If

                ' Looks for an open window named dtlTARForm; if one exists, its controls are
                ' swapped for the new list and it is brought to the front without a new ShowDialog
                ' call.
                If flag = 1 Then
                    dtlForm = Application.OpenForms.Item("dtlTARForm")
                    If Not dtlForm Is Nothing Then
                        dtlForm.WindowState = FormWindowState.Normal
                        dtlForm.Controls.Clear()
                        dtlForm.Controls.Add(DtlList)
                        dtlForm.Text = dtlName
                        dtlForm.BringToFront()
                        dtlForm.StartPosition = FormStartPosition.CenterScreen
                    Else

                        ' Otherwise a new fixed-size window is created, shown modally, and
                        ' disposed once the user closes it.
                        dtlForm = New Form
                        dtlForm.Name = "dtlTARForm"
                        ' The CRAC table has six columns, so its window and list are 650 wide,
                        ' against 550 for the rack and PDU tables.
                        If intersectList.Items(n).SubItems(0).Text = "View CRAC Details" Then
                            dtlForm.Height = 400
                            dtlForm.Width = 650
                            DtlList.Height = 370
                            DtlList.Width = 650
                        Else
                            dtlForm.Height = 400
                            dtlForm.Width = 550
                            DtlList.Height = 370
                            DtlList.Width = 550
                        End If
                        dtlForm.AutoSize = False
                        dtlForm.MaximizeBox = False
                        dtlForm.Icon = Me.Icon
                        dtlForm.Text = dtlName
                        dtlForm.FormBorderStyle = FormBorderStyle.FixedSingle
                        dtlForm.StartPosition = FormStartPosition.CenterScreen
                        dtlForm.Controls.Clear()
                        dtlForm.Controls.Add(DtlList)
                        dtlForm.ShowDialog()
                        dtlForm.Dispose()
                    End If
                    ' Only the first matching detail row is shown, even when more rows are
                    ' selected.
                    Exit For
                End If
            Next n
        Catch ex As Exception
        End Try
    End Sub

End Class
