' Creates numbered folders inside the simulation's folder, looping on the count of ArrAllParaSim
' together with the SimLoc and SimName members, and shows any error in a message box.
Imports System.IO

Partial Public Class MainWindow
    Inherits Form

    Public Sub CreateParaFolders()
        Dim ParaCount As Integer = 0
        Dim Parafile As String = String.Empty
        Try
            If (Me.ArrAllParaSim.Count > 0) Then
                Dim Ipara As Integer = Me.ArrAllParaSim.Count
                ParaCount = 0
                Do While (ParaCount <= Ipara)
                    ' With SimName "Run", this gives SimLoc\Run\Run0, then SimLoc\Run\Run1, and so
                    ' on.
                    Parafile = SimLoc & "\" & SimName & "\" & SimName & ParaCount.ToString
                    ' Folders that already exist are left as they are, so a repeat call only adds
                    ' the missing ones.
                    If (Not Directory.Exists(Parafile)) Then
                        Directory.CreateDirectory(Parafile)
                    End If
                    ParaCount = (ParaCount + 1)
                Loop
            End If
        Catch exception As Exception
            ' An error stops the loop, and folders created before it remain.
            MsgBox(exception.Message, MsgBoxStyle.Critical, "CoolSim")
        End Try
    End Sub

End Class
