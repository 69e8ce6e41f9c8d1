<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditConfig_
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblName = New System.Windows.Forms.Label
        Me.NumValue = New System.Windows.Forms.NumericUpDown
        Me.TrkValue = New System.Windows.Forms.TrackBar
        Me.LblRange = New System.Windows.Forms.Label
        Me.LblView = New System.Windows.Forms.Label
        CType(Me.NumValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrkValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblName
        '
        Me.LblName.Location = New System.Drawing.Point(3, 7)
        Me.LblName.Name = "LblName"
        Me.LblName.Size = New System.Drawing.Size(140, 16)
        Me.LblName.Text = "CName"
        '
        'NumValue
        '
        Me.NumValue.Location = New System.Drawing.Point(145, 3)
        Me.NumValue.Name = "NumValue"
        Me.NumValue.Size = New System.Drawing.Size(70, 21)
        Me.NumValue.TabIndex = 0
        '
        'TrkValue
        '
        Me.TrkValue.AutoSize = False
        Me.TrkValue.Location = New System.Drawing.Point(270, 2)
        Me.TrkValue.Name = "TrkValue"
        Me.TrkValue.Size = New System.Drawing.Size(220, 25)
        Me.TrkValue.TabIndex = 1
        Me.TrkValue.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'LblRange
        '
        Me.LblRange.Location = New System.Drawing.Point(495, 7)
        Me.LblRange.Name = "LblRange"
        Me.LblRange.Size = New System.Drawing.Size(90, 16)
        Me.LblRange.Text = "CRange"
        '
        'LblView
        '
        Me.LblView.ForeColor = System.Drawing.Color.Green
        Me.LblView.Location = New System.Drawing.Point(588, 7)
        Me.LblView.Name = "LblView"
        Me.LblView.Size = New System.Drawing.Size(115, 16)
        Me.LblView.Text = "CView"
        '
        'EditConfig_
        '
        Me.Controls.Add(Me.LblName)
        Me.Controls.Add(Me.NumValue)
        Me.Controls.Add(Me.TrkValue)
        Me.Controls.Add(Me.LblRange)
        Me.Controls.Add(Me.LblView)
        Me.Name = "EditConfig_"
        Me.Size = New System.Drawing.Size(705, 29)
        CType(Me.NumValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrkValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents NumValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents TrkValue As System.Windows.Forms.TrackBar
    Friend WithEvents LblRange As System.Windows.Forms.Label
    Friend WithEvents LblView As System.Windows.Forms.Label
End Class
