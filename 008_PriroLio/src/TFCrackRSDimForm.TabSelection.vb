' Switches which dimension diagram the form shows when the user changes tabs. Each tab gets its
' own group box, and the flow direction in CracInletFlowModule.TFFlowDir picks a single picture
' box inside it. Tab 0 shows the ZY/XY group and tab 1 the ZX group. Within each group, "+X" or
' "-X" selects one image and every other value selects a different one.
Partial Public Class TFCrackRSDimForm
    Inherits System.Windows.Forms.Form

    Private Sub tabRSDimForTFCrac_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabRSDimForTFCrac.SelectedIndexChanged

        ' Only indexes 0 and 1 are handled, so selecting any other tab leaves the previous
        ' visibility settings in place.
        Select Case tabRSDimForTFCrac.SelectedIndex
            Case 0
                grBoxZY_XY.Visible = True
                grboxZX.Visible = False

                ' Any direction other than exactly "+X" or "-X", including an unset one, falls to
                ' the Else branch and shows the XY image.
                If CracInletFlowModule.TFFlowDir = "+X" Or CracInletFlowModule.TFFlowDir = "-X" Then

                    PictureBoxZY1.Visible = True
                    PictureBoxZY2.Visible = False
                    PictureBoxZY3.Visible = False
                    PictureBoxZY4.Visible = False

                    PictureBoxXY1.Visible = False
                    PictureBoxXY2.Visible = False

                Else

                    PictureBoxZY1.Visible = False
                    PictureBoxZY2.Visible = False
                    PictureBoxZY3.Visible = False
                    PictureBoxZY4.Visible = False

                    PictureBoxXY1.Visible = True
                    PictureBoxXY2.Visible = False

                End If

            Case 1
                grBoxZY_XY.Visible = False
                grboxZX.Visible = True

                If CracInletFlowModule.TFFlowDir = "+X" Or CracInletFlowModule.TFFlowDir = "-X" Then

                    PictureBoxZX1.Visible = True
                    PictureBoxZX2.Visible = False
                    PictureBoxZX3.Visible = False
                    PictureBoxZX4.Visible = False
                    PictureBoxZX5.Visible = False
                    PictureBoxZX6.Visible = False

                Else
                    ' Non-X flow shows the fourth ZX image, not the first.
                    PictureBoxZX1.Visible = False
                    PictureBoxZX2.Visible = False
                    PictureBoxZX3.Visible = False
                    PictureBoxZX4.Visible = True
                    PictureBoxZX5.Visible = False
                    PictureBoxZX6.Visible = False

                End If

        End Select

    End Sub
End Class
