<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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
        Me.components = New System.ComponentModel.Container
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.CommandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ReadConfigToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WriteConfigToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Close1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Close2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UploadPictureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TimersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VoltageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FrequencyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EventLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CalibrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.VoltCalibrateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripComboBox2 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripComboBox3 = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripTextBox4 = New System.Windows.Forms.ToolStripTextBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.Button1 = New System.Windows.Forms.Button
        Me.TmrMain = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommandToolStripMenuItem, Me.SettingsToolStripMenuItem, Me.EventLogToolStripMenuItem, Me.CalibrateToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(980, 25)
        Me.MenuStrip1.TabIndex = 0
        '
        'CommandToolStripMenuItem
        '
        Me.CommandToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReadConfigToolStripMenuItem, Me.WriteConfigToolStripMenuItem, Me.Close1ToolStripMenuItem, Me.Close2ToolStripMenuItem, Me.AutoManualToolStripMenuItem, Me.UploadPictureToolStripMenuItem})
        Me.CommandToolStripMenuItem.Name = "CommandToolStripMenuItem"
        Me.CommandToolStripMenuItem.Text = "操作"
        '
        'ReadConfigToolStripMenuItem
        '
        Me.ReadConfigToolStripMenuItem.Name = "ReadConfigToolStripMenuItem"
        Me.ReadConfigToolStripMenuItem.Text = "读取配置"
        '
        'WriteConfigToolStripMenuItem
        '
        Me.WriteConfigToolStripMenuItem.Name = "WriteConfigToolStripMenuItem"
        Me.WriteConfigToolStripMenuItem.Text = "写入配置"
        '
        'Close1ToolStripMenuItem
        '
        Me.Close1ToolStripMenuItem.Name = "Close1ToolStripMenuItem"
        Me.Close1ToolStripMenuItem.Text = "一路合闸"
        '
        'Close2ToolStripMenuItem
        '
        Me.Close2ToolStripMenuItem.Name = "Close2ToolStripMenuItem"
        Me.Close2ToolStripMenuItem.Text = "二路合闸"
        '
        'AutoManualToolStripMenuItem
        '
        Me.AutoManualToolStripMenuItem.Name = "AutoManualToolStripMenuItem"
        Me.AutoManualToolStripMenuItem.Text = "自动/手动"
        '
        'UploadPictureToolStripMenuItem
        '
        Me.UploadPictureToolStripMenuItem.Name = "UploadPictureToolStripMenuItem"
        Me.UploadPictureToolStripMenuItem.Text = "上传图片"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TimersToolStripMenuItem, Me.SystemToolStripMenuItem, Me.VoltageToolStripMenuItem, Me.FrequencyToolStripMenuItem})
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Text = "参数设置"
        '
        'TimersToolStripMenuItem
        '
        Me.TimersToolStripMenuItem.Name = "TimersToolStripMenuItem"
        Me.TimersToolStripMenuItem.Text = "定时器"
        '
        'SystemToolStripMenuItem
        '
        Me.SystemToolStripMenuItem.Name = "SystemToolStripMenuItem"
        Me.SystemToolStripMenuItem.Text = "系统"
        '
        'VoltageToolStripMenuItem
        '
        Me.VoltageToolStripMenuItem.Name = "VoltageToolStripMenuItem"
        Me.VoltageToolStripMenuItem.Text = "电压"
        '
        'FrequencyToolStripMenuItem
        '
        Me.FrequencyToolStripMenuItem.Name = "FrequencyToolStripMenuItem"
        Me.FrequencyToolStripMenuItem.Text = "频率"
        '
        'EventLogToolStripMenuItem
        '
        Me.EventLogToolStripMenuItem.Name = "EventLogToolStripMenuItem"
        Me.EventLogToolStripMenuItem.Text = "事件记录"
        '
        'CalibrateToolStripMenuItem
        '
        Me.CalibrateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClockToolStripMenuItem, Me.VoltCalibrateToolStripMenuItem})
        Me.CalibrateToolStripMenuItem.Name = "CalibrateToolStripMenuItem"
        Me.CalibrateToolStripMenuItem.Text = "校准"
        '
        'ClockToolStripMenuItem
        '
        Me.ClockToolStripMenuItem.Name = "ClockToolStripMenuItem"
        Me.ClockToolStripMenuItem.Text = "时钟校准"
        '
        'VoltCalibrateToolStripMenuItem
        '
        Me.VoltCalibrateToolStripMenuItem.Name = "VoltCalibrateToolStripMenuItem"
        Me.VoltCalibrateToolStripMenuItem.Text = "电压校准"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripComboBox1, Me.ToolStripLabel2, Me.ToolStripComboBox2, Me.ToolStripLabel3, Me.ToolStripComboBox3, Me.ToolStripLabel4, Me.ToolStripTextBox4})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(980, 25)
        Me.ToolStrip1.TabIndex = 1
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Text = "型号"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.Items.AddRange(New Object() {"HAT520N", "HAT530N", "BQ3H"})
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(100, 25)
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Text = "端口"
        '
        'ToolStripComboBox2
        '
        Me.ToolStripComboBox2.Name = "ToolStripComboBox2"
        Me.ToolStripComboBox2.Size = New System.Drawing.Size(100, 25)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Text = "语言"
        '
        'ToolStripComboBox3
        '
        Me.ToolStripComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox3.Name = "ToolStripComboBox3"
        Me.ToolStripComboBox3.Size = New System.Drawing.Size(100, 25)
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Text = "配置文件："
        Me.ToolStripLabel4.Visible = False
        '
        'ToolStripTextBox4
        '
        Me.ToolStripTextBox4.Name = "ToolStripTextBox4"
        Me.ToolStripTextBox4.Size = New System.Drawing.Size(120, 25)
        Me.ToolStripTextBox4.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 618)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(980, 22)
        Me.StatusStrip1.TabIndex = 2
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(300, 16)
        Me.ToolStripProgressBar1.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(880, 585)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 27)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "取消"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'TmrMain
        '
        Me.TmrMain.Interval = 100
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(980, 640)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.Text = "HAT500"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents CommandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadConfigToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WriteConfigToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Close1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Close2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadPictureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VoltageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrequencyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EventLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VoltCalibrateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBox2 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripComboBox3 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripTextBox4 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TmrMain As System.Windows.Forms.Timer
End Class
