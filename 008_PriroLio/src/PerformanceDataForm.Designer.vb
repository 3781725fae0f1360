Partial Class PerformanceDataForm
    Inherits System.Windows.Forms.Form

    Private at1 As Integer
    Private at2 As Integer
    Private at3 As Integer
    Private at4 As Integer
    Private at5 As Integer
    Private at6 As Integer
    Private at7 As Integer
    Private at8 As Integer
    Private at9 As Integer
    Private at10 As Integer
    Private at11 As Integer
    Private at12 As Integer
    Private at13 As Integer
    Private at14 As Integer
    Private at15 As Integer
    Private at16 As Integer
    Private at17 As Integer
    Private hr1 As Integer
    Private hr2 As Integer
    Private hr3 As Integer
    Private hr4 As Integer
    Private hr5 As Integer
    Private hr6 As Integer
    Private hr7 As Integer
    Private hr8 As Integer
    Private hr9 As Integer
    Private hr10 As Integer
    Private hr11 As Integer
    Private hr12 As Integer
    Private hr13 As Integer
    Private hr14 As Integer
    Private hr15 As Integer
    Private hr16 As Integer
    Private hr17 As Integer
    Private st1 As Integer
    Private st2 As Integer
    Private st3 As Integer
    Private st4 As Integer
    Private st5 As Integer
    Private st6 As Integer
    Private st7 As Integer
    Private st8 As Integer
    Private st9 As Integer
    Private st10 As Integer
    Private st11 As Integer
    Private st12 As Integer
    Private st13 As Integer
    Private st14 As Integer
    Private st15 As Integer
    Private st16 As Integer
    Private st17 As Integer
    Private fu As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form覆盖 Dispose 以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cancelBttn As System.Windows.Forms.Button
    Friend WithEvents aaplyBttn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents retU As ComboBox
    Friend WithEvents AirPanel As Label
    Friend WithEvents editthermotempUnit As ComboBox
    Friend WithEvents editthermotemp As TextBox
    Friend WithEvents Label204 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents airData1 As TextBox
    Friend WithEvents airData2 As TextBox
    Friend WithEvents airData3 As TextBox
    Friend WithEvents airData4 As TextBox
    Friend WithEvents airData5 As TextBox
    Friend WithEvents airData6 As TextBox
    Friend WithEvents airData7 As TextBox
    Friend WithEvents airData8 As TextBox
    Friend WithEvents airData9 As TextBox
    Friend WithEvents airData10 As TextBox
    Friend WithEvents heatData10 As TextBox
    Friend WithEvents heatData9 As TextBox
    Friend WithEvents heatData8 As TextBox
    Friend WithEvents heatData7 As TextBox
    Friend WithEvents heatData6 As TextBox
    Friend WithEvents heatData5 As TextBox
    Friend WithEvents heatData4 As TextBox
    Friend WithEvents heatData3 As TextBox
    Friend WithEvents heatData2 As TextBox
    Friend WithEvents heatData1 As TextBox
    Friend WithEvents DataNum As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents Label179 As Label
    Friend WithEvents Label111 As Label
    Friend WithEvents SupCoolSpec As ComboBox
    Friend WithEvents AirFlowUnit As ComboBox
    Friend WithEvents AirflowInput As TextBox
    Friend WithEvents HeatPanel As Label
    Friend WithEvents tempDropPanel As Label
    Friend WithEvents TempPanel As Label
    Friend WithEvents heatU As ComboBox
    Friend WithEvents tempU As ComboBox
    Friend WithEvents airData11 As TextBox
    Friend WithEvents heatData11 As TextBox
    Friend WithEvents airData12 As TextBox
    Friend WithEvents heatData12 As TextBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents airdata13 As TextBox
    Friend WithEvents heatData13 As TextBox
    Friend WithEvents airData14 As TextBox
    Friend WithEvents heatData14 As TextBox
    Friend WithEvents airData15 As TextBox
    Friend WithEvents heatData15 As TextBox
    Friend WithEvents airData16 As TextBox
    Friend WithEvents heatData16 As TextBox
    Friend WithEvents airData17 As TextBox
    Friend WithEvents heatData17 As TextBox
    Friend WithEvents airData18 As TextBox
    Friend WithEvents airData19 As TextBox
    Friend WithEvents airData20 As TextBox
    Friend WithEvents airData21 As TextBox
    Friend WithEvents heatData21 As TextBox
    Friend WithEvents heatData20 As TextBox
    Friend WithEvents heatData19 As TextBox
    Friend WithEvents heatData18 As TextBox
End Class
