''' <summary>
''' Lets the user pick all trials or a single trial to download; the buttons set DialogResult to OK
''' or Cancel, which closes the form when it is shown modally. Main must be assigned before the form
''' loads: Load adds one entry per item in Main.ArrAllParaSim, so three items give Trial1, Trial2
''' and Trial3, then copies Main's icon, and if Main is unset the exception is swallowed and the
''' list stays empty. Choosing the single-trial option enables the list and selects its first entry;
''' choosing all disables it.
''' </summary>
Public Class DownloadRPTForm

    Private m_Main As MainWindow
    Public Property Main() As MainWindow
        Get
            Return m_Main
        End Get
        Set(ByVal vData As MainWindow)
            m_Main = vData
        End Set
    End Property

    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub DownloadRPTForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim Cnt As Integer
            Dim Cmd As String
            If Main.ArrAllParaSim.Count > 0 Then
                For Cnt = 0 To Main.ArrAllParaSim.Count - 1
                    Cmd = "Trial" & (Cnt + 1).ToString
                    Me.cmbRun.Items.Add(Cmd)

                Next
            End If
            Me.Icon = Main.Icon

        Catch ex As System.Exception

        End Try

    End Sub

    Private Sub rbtAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAll.CheckedChanged
        If rbtAll.Checked = True Then
            lblRun.Enabled = False
            cmbRun.Enabled = False
        End If
    End Sub


    Private Sub rbtOne_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtOne.CheckedChanged
        If rbtOne.Checked = True Then
            lblRun.Enabled = True
            cmbRun.Enabled = True
            If cmbRun.Items.Count > 0 Then
                cmbRun.SelectedIndex = 0
            End If
        End If
    End Sub
End Class
