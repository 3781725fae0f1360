Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents editbaffleLocation As System.Windows.Forms.ComboBox
    Friend WithEvents editbafflePlane As System.Windows.Forms.ComboBox
    Friend WithEvents editbaffleEndZUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editbaffleEndZ As System.Windows.Forms.TextBox
    Friend WithEvents editbafflestartZUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editbaffleEndYUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editbafflestartYUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editbafflestartZ As System.Windows.Forms.TextBox
    Friend WithEvents editbaffleEndY As System.Windows.Forms.TextBox
    Friend WithEvents editbafflestartY As System.Windows.Forms.TextBox
    Friend WithEvents editbaffleEndXUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editbaffleEndX As System.Windows.Forms.TextBox
    Friend WithEvents editbafflestartX As System.Windows.Forms.TextBox
    Friend WithEvents editbafflestartXUnit As System.Windows.Forms.ComboBox
    Friend WithEvents nonRaisedFloor As System.Windows.Forms.RadioButton
End Class
