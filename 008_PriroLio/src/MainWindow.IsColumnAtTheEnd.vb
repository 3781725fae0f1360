' Works out which of the four room walls is fully lined by cuboid blocks, setting N_FLAG, S_FLAG,
' E_FLAG and W_FLAG. isColumnAttheEnd reads blockObject, block_count and objRoom, and writes flags
' that are shared form state. The method also carries a set of WithEvents control fields belonging
' to the MainWindow form.
#Region "Imports"
Imports System
Imports System.Math
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Welvoro.CoolSim
Imports Welvoro.Comm
Imports Welvoro.Comm.Drawing
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Windows.Forms.SortOrder
Imports System.Net.Sockets
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports GraphicsSurface
Imports GraphicObjects
#End Region
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form
    Public Sub isColumnAttheEnd()
        Dim im As Integer
        Dim ed As Integer = -1
        Dim gd As Integer = -1
        Dim hd As Integer = -1
        ' All four flags are cleared first, so a wall no longer covered reads False even if an
        ' earlier call set it.
        N_FLAG = False
        S_FLAG = False
        E_FLAG = False
        W_FLAG = False
        Dim nl, k, sl As Integer
        Dim lb, db, Xa, Ya As Double
        Dim Wtot1 As Double = 0
        Dim Wtot2 As Double = 0
        Dim Ltot1 As Double = 0
        Dim Ltot2 As Double = 0

        ' Only blocks whose flag is set, whose loc is 1 or 2, and whose type is cub are counted.
        For im = 0 To block_count - 1
            If blockObject(im).flag Then
                If blockObject(im).loc = 2 Or blockObject(im).loc = 1 Then
                    If blockObject(im).type = [CType].cub Then
                        ''''''''''''  FOR CUBOID BLOCK
                        lb = blockObject(im).cub.length
                        db = blockObject(im).cub.width
                        Xa = blockObject(im).cub.Xdist
                        Ya = blockObject(im).cub.Zdist

                        ' Each measure is passed through returntofeetindex with its own unit field
                        ' before any comparison with objRoom's dimensions.
                        lb = returntofeetindex(lb, blockObject(im).cub.lUnit)
                        db = returntofeetindex(db, blockObject(im).cub.wUnit)
                        Xa = returntofeetindex(Xa, blockObject(im).cub.xUnit)
                        Ya = returntofeetindex(Ya, blockObject(im).cub.zUnit)

                        ' A gap below 0.0001 counts as zero, absorbing floating-point rounding. A
                        ' block at the X origin adds its width to the west-side total.
                        If Xa < 0.0001 Then
                            Wtot1 += db
                        End If
                        If Ya < 0.0001 Then
                            Ltot1 += lb
                        End If
                        ' A block's far end meets the room end when Xa plus lb equals RoomLength,
                        ' for example 12 + 8 = 20 in a room 20 long.
                        If Math.Abs(Xa + lb - objRoom.RoomLength) < 0.0001 Then
                            Wtot2 += db
                        End If
                        If Math.Abs(Ya + db - objRoom.RoomWidth) < 0.0001 Then
                            Ltot2 += lb
                        End If
                    End If
                End If
            End If
        Next

        ' Each total is compared with the full side. For example, widths 4 and 6 flush at X zero
        ' in a room 10 wide give Wtot1 = 10, so W_FLAG is set. Overlapping blocks are each added
        ' in full.
        If Math.Abs(Wtot1 - objRoom.RoomWidth) < 0.0001 Then
            W_FLAG = True
        End If
        If Math.Abs(Wtot2 - objRoom.RoomWidth) < 0.0001 Then
            E_FLAG = True
        End If
        If Math.Abs(Ltot1 - objRoom.RoomLength) < 0.0001 Then
            N_FLAG = True
        End If
        If Math.Abs(Ltot2 - objRoom.RoomLength) < 0.0001 Then
            S_FLAG = True
        End If
    End Sub

    ''' <summary>
    ''' These WithEvents fields let Handles clauses bind to the events of these controls and the
    ''' layout form.
    ''' </summary>
    Private WithEvents mfrs As TileLayoutForm
    Friend WithEvents menuNavigator As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents btnRackBuilder As System.Windows.Forms.Button
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents chkRackBuilder As System.Windows.Forms.CheckBox
    Friend WithEvents grbAdaptiveTile As System.Windows.Forms.GroupBox
    Friend WithEvents Label330 As System.Windows.Forms.Label
    Friend WithEvents Label333 As System.Windows.Forms.Label
    Friend WithEvents Label338 As System.Windows.Forms.Label
    Friend WithEvents Label337 As System.Windows.Forms.Label
    Friend WithEvents Label339 As System.Windows.Forms.Label
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuViewRPTManually As System.Windows.Forms.MenuItem
    Friend WithEvents btnTileLekage As System.Windows.Forms.Button
    Friend WithEvents TabPageLayout As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
