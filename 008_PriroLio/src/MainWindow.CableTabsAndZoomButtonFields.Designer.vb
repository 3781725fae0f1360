Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents editTileNumber As System.Windows.Forms.ComboBox
    Friend WithEvents Label133 As System.Windows.Forms.Label
    Friend WithEvents createCable As System.Windows.Forms.Button
    Friend WithEvents editCableTabcontrol As System.Windows.Forms.TabControl
    Friend WithEvents Label180 As System.Windows.Forms.Label
    Friend WithEvents Label181 As System.Windows.Forms.Label
    Friend WithEvents editCableZUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editCableZDist As System.Windows.Forms.TextBox
    Friend WithEvents Label182 As System.Windows.Forms.Label
    Friend WithEvents Label183 As System.Windows.Forms.Label
    Friend WithEvents Label184 As System.Windows.Forms.Label
    Friend WithEvents editCableOpenunit As System.Windows.Forms.ComboBox
    Friend WithEvents editCableOpen As System.Windows.Forms.TextBox
    Friend WithEvents Label185 As System.Windows.Forms.Label
    Friend WithEvents editCableColor As System.Windows.Forms.Label
    Friend WithEvents Label186 As System.Windows.Forms.Label
    Friend WithEvents createCableTabcontrol As System.Windows.Forms.TabControl
    Friend WithEvents createcableGeometry As System.Windows.Forms.TabPage
    Friend WithEvents createCabelWidunit As System.Windows.Forms.ComboBox
    Friend WithEvents createCabelWid As System.Windows.Forms.TextBox
    Friend WithEvents createCabelLen As System.Windows.Forms.TextBox
    Friend WithEvents Label187 As System.Windows.Forms.Label
    Friend WithEvents Label188 As System.Windows.Forms.Label
    Friend WithEvents createCabelLenunit As System.Windows.Forms.ComboBox
    Friend WithEvents createCableName As System.Windows.Forms.TextBox
    Friend WithEvents createCableZUnit As System.Windows.Forms.ComboBox
    Friend WithEvents createCableZDist As System.Windows.Forms.TextBox
    Friend WithEvents CreateCabelXDist As System.Windows.Forms.TextBox
    Friend WithEvents Label189 As System.Windows.Forms.Label
    Friend WithEvents Label190 As System.Windows.Forms.Label
    Friend WithEvents createCabeXUnit As System.Windows.Forms.ComboBox
    Friend WithEvents Label191 As System.Windows.Forms.Label
    Friend WithEvents createcableFlow As System.Windows.Forms.TabPage
    Friend WithEvents createCableOpenunit As System.Windows.Forms.ComboBox
    Friend WithEvents createCableOpen As System.Windows.Forms.TextBox
    Friend WithEvents Label192 As System.Windows.Forms.Label
    Friend WithEvents createcableDisplay As System.Windows.Forms.TabPage
    Friend WithEvents createCableColor As System.Windows.Forms.Label
    Friend WithEvents Label193 As System.Windows.Forms.Label
    Friend WithEvents editCableWidunit As System.Windows.Forms.ComboBox
    Friend WithEvents editCableWid As System.Windows.Forms.TextBox
    Friend WithEvents editCableLen As System.Windows.Forms.TextBox
    Friend WithEvents editCableLenunit As System.Windows.Forms.ComboBox
    Friend WithEvents editCableName As System.Windows.Forms.TextBox
    Friend WithEvents editCableXDist As System.Windows.Forms.TextBox
    Friend WithEvents editCableXUnit As System.Windows.Forms.ComboBox
    Friend WithEvents editcableGeometry As System.Windows.Forms.TabPage
    Friend WithEvents editcableFlow As System.Windows.Forms.TabPage
    Friend WithEvents editcableDisplay As System.Windows.Forms.TabPage
    Friend WithEvents dummyCableName As System.Windows.Forms.TextBox
    Friend WithEvents Label194 As System.Windows.Forms.Label
    Friend WithEvents editTileNum As System.Windows.Forms.TextBox
    Friend WithEvents alignXBttn As System.Windows.Forms.Button
    Friend WithEvents alignZBttn As System.Windows.Forms.Button
    Friend WithEvents fitToScreen As System.Windows.Forms.Button
    Friend WithEvents DoubleX As System.Windows.Forms.Button
    Friend WithEvents HalfX As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents Label196 As System.Windows.Forms.Label
    Friend WithEvents createPerofRackFlow As System.Windows.Forms.TextBox


End Class
