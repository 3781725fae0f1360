''' <summary>
''' Lists the objects whose names are too long for the model, each with its type.
''' </summary>
Public Class ObjNamesFailForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Left empty here; in Details view an item's text fills the Name column and its first subitem
    ''' fills the Type column.
    ''' </summary>
    Friend WithEvents NAMESList As System.Windows.Forms.ListView

    Public Sub New()
        MyBase.New()
        Me.Text = "Object Names"
        ' CenterParent takes effect when the form is shown modally with ShowDialog.
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(360, 260)
        Dim msgLabel As New System.Windows.Forms.Label
        msgLabel.Text = "These names are longer than 11 characters. Please shorten them."
        msgLabel.Location = New System.Drawing.Point(8, 8)
        msgLabel.Size = New System.Drawing.Size(344, 20)
        NAMESList = New System.Windows.Forms.ListView
        NAMESList.View = System.Windows.Forms.View.Details
        NAMESList.FullRowSelect = True
        NAMESList.Columns.Add("Name", 200)
        NAMESList.Columns.Add("Type", 120)
        ' Starts at 32, just under the label, which spans 8 to 28.
        NAMESList.Location = New System.Drawing.Point(8, 32)
        NAMESList.Size = New System.Drawing.Size(344, 220)
        ' Anchored on all sides, the list resizes with the form while the label keeps its default
        ' top-left anchor.
        NAMESList.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Controls.AddRange(New System.Windows.Forms.Control() {msgLabel, NAMESList})
    End Sub

End Class
