Imports GraphicObjects
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Drawing.Drawing2D
Imports Welvoro.Comm
Imports Welvoro.Comm.Graphics

Partial Public Class MainWindow
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' runMenu is declared WithEvents, so any MainWindow method with a Handles runMenu.Click clause
	''' receives its clicks, and assigning a new MenuItem to this field moves those handlers to the
	''' new item.
	''' </summary>
	Friend WithEvents runMenu As System.Windows.Forms.MenuItem
	Friend WithEvents Label144 As System.Windows.Forms.Label
	''' <summary>
	''' blockZDist and blockXDist are plain TextBoxes, so their values arrive as unvalidated text,
	''' and any code reading them must parse it and cope with empty or non-numeric input.
	''' </summary>
	Friend WithEvents blockZDist As System.Windows.Forms.TextBox
	Friend WithEvents blockXDist As System.Windows.Forms.TextBox
	Friend WithEvents Label25 As System.Windows.Forms.Label
	Friend WithEvents Label24 As System.Windows.Forms.Label
	Friend WithEvents Label22 As System.Windows.Forms.Label
	Friend WithEvents Label20 As System.Windows.Forms.Label
	Friend WithEvents Label21 As System.Windows.Forms.Label
	''' <summary>
	''' blockCubPanel is a container, so showing or hiding this one Panel shows or hides all of its
	''' child controls together.
	''' </summary>
	Friend WithEvents blockCubPanel As System.Windows.Forms.Panel
	''' <summary>
	''' The edit* controls repeat the block* entry controls for changing an existing block, so
	''' adding or renaming an input in one set needs the same change in the other.
	''' </summary>
	Friend WithEvents editblockCubPanel As System.Windows.Forms.Panel
	Friend WithEvents Label146 As System.Windows.Forms.Label
	Friend WithEvents Label77 As System.Windows.Forms.Label
	Friend WithEvents Label78 As System.Windows.Forms.Label
	Friend WithEvents Label79 As System.Windows.Forms.Label
	Friend WithEvents Label80 As System.Windows.Forms.Label
	Friend WithEvents Label81 As System.Windows.Forms.Label
	Friend WithEvents polyPanel As System.Windows.Forms.Panel
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label65 As System.Windows.Forms.Label
	Friend WithEvents Label152 As System.Windows.Forms.Label
	Friend WithEvents Label153 As System.Windows.Forms.Label
	Friend WithEvents Label154 As System.Windows.Forms.Label
End Class
