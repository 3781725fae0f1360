Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    Friend WithEvents tileoffsetxunit As System.Windows.Forms.ComboBox
    Friend WithEvents Label332 As System.Windows.Forms.Label
    Friend WithEvents editBlockYcentNew As System.Windows.Forms.TextBox
    Friend WithEvents editBlockRadNew As System.Windows.Forms.TextBox
    Friend WithEvents editBlockstartYNew As System.Windows.Forms.TextBox
    Friend WithEvents editBlockIrregYNew As System.Windows.Forms.TextBox
    Friend WithEvents editcylyzplanerinputNew As System.Windows.Forms.TextBox
    Friend WithEvents editcylxyplanerinputNew As System.Windows.Forms.TextBox
    Friend WithEvents editcylxyplaneyinputNew As System.Windows.Forms.TextBox
    Friend WithEvents editcylyzplaneyinputNew As System.Windows.Forms.TextBox
    Friend WithEvents guideMeBlock As System.Windows.Forms.Button
    Friend WithEvents tilelayoutbutton As System.Windows.Forms.Button
    Friend WithEvents editblocklocnew2 As System.Windows.Forms.ComboBox
    Friend WithEvents roomguideme As System.Windows.Forms.Button
    Friend WithEvents POSTCABLE As System.Windows.Forms.GroupBox
    Friend WithEvents maxcableunit As System.Windows.Forms.Label
    Friend WithEvents mincableunit As System.Windows.Forms.Label
    Friend WithEvents cabledisplay As System.Windows.Forms.Button
    Friend WithEvents GroupBox39 As System.Windows.Forms.GroupBox
    Friend WithEvents cableclip As System.Windows.Forms.RadioButton
    Friend WithEvents cableloc As System.Windows.Forms.RadioButton
    Friend WithEvents cableglob As System.Windows.Forms.RadioButton
    Friend WithEvents maxcable As System.Windows.Forms.TextBox
    Friend WithEvents mincable As System.Windows.Forms.TextBox
    Friend WithEvents Label334 As System.Windows.Forms.Label
    Friend WithEvents Label335 As System.Windows.Forms.Label
    Friend WithEvents postentitycable As System.Windows.Forms.ComboBox
    Friend WithEvents Label336 As System.Windows.Forms.Label
End Class
