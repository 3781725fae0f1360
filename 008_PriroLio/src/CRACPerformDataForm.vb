' Declares part of a Windows Forms dialog: integer state fields, the control fields it exposes, a
' constructor that clears a flag before building the designer layout, and a Dispose override that
' releases the component container.
Imports System.Data.OleDb
Imports System.Math
Imports Welvoro.CoolSim
Imports Welvoro.CoolSim.CLib
Imports Microsoft.VisualBasic
Imports Welvoro.Rsf.Common
Imports Welvoro.Rsf.Core

Partial Public Class CRACPerformDataForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Twenty-six per-instance integer fields; like all Integer fields they start at 0 until
    ''' assigned.
    ''' </summary>
    Dim at1, at2, at3, at4, at5, at6, at7, at8, at9, at10, at11, at12, at13, hr1, hr2, hr3, hr4, hr5, hr6, hr7, hr8, hr9, hr10, hr11, hr12, hr13 As Integer
    Dim st1, st2, st3, st4, st5, st6, st7, st8, st9, st10, st11, st12, st13 As Integer
    Dim fu, loadflag As Integer

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to the events of whichever control is assigned to
    ''' each field.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents aaplyBttn As System.Windows.Forms.Button
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents Label179 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AirFlowUnit As System.Windows.Forms.ComboBox
    Friend WithEvents AirflowInput As System.Windows.Forms.TextBox
    Friend WithEvents CrackSpec As System.Windows.Forms.ComboBox
    Friend WithEvents DataNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents airData4 As System.Windows.Forms.TextBox
    Friend WithEvents airData3 As System.Windows.Forms.TextBox
    Friend WithEvents airData2 As System.Windows.Forms.TextBox

    Public Sub New()
        MyBase.New()
        ' Set before InitializeComponent, so any code run during initialization reads loadflag as
        ' 0.
        loadflag = 0
        '此呼叫為 Windows Form 設計工具的必要項。
        InitializeComponent()

    End Sub

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, not during
        ' finalization, and only when the container exists.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both paths so the form's own resources are still freed.
        MyBase.Dispose(disposing)
    End Sub

End Class
