<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Calibrate_DataTime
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Calibrate_DataTime))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Groupbox2 = New System.Windows.Forms.GroupBox
        Me._Frame2_88 = New System.Windows.Forms.GroupBox
        Me.DateTimePicker2 = New System.Windows.Forms.DateTimePicker
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker
        Me.TimeSet_Command = New System.Windows.Forms.Button
        Me._Label68_0 = New System.Windows.Forms.Label
        Me._Label68_1 = New System.Windows.Forms.Label
        Me._Frame2_89 = New System.Windows.Forms.GroupBox
        Me.PCTime_Command = New System.Windows.Forms.Button
        Me._Frame2_90 = New System.Windows.Forms.GroupBox
        Me._Label68_2 = New System.Windows.Forms.Label
        Me.Date_Label = New System.Windows.Forms.Label
        Me._Label68_4 = New System.Windows.Forms.Label
        Me.Time_Label = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.Groupbox2.SuspendLayout()
        Me._Frame2_88.SuspendLayout()
        Me._Frame2_89.SuspendLayout()
        Me._Frame2_90.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.Controls.Add(Me.Groupbox2)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'Groupbox2
        '
        Me.Groupbox2.AccessibleDescription = Nothing
        Me.Groupbox2.AccessibleName = Nothing
        resources.ApplyResources(Me.Groupbox2, "Groupbox2")
        Me.Groupbox2.BackgroundImage = Nothing
        Me.Groupbox2.Controls.Add(Me._Frame2_88)
        Me.Groupbox2.Controls.Add(Me._Frame2_89)
        Me.Groupbox2.Controls.Add(Me._Frame2_90)
        Me.Groupbox2.ForeColor = System.Drawing.Color.Blue
        Me.Groupbox2.Name = "Groupbox2"
        Me.Groupbox2.TabStop = False
        '
        '_Frame2_88
        '
        Me._Frame2_88.AccessibleDescription = Nothing
        Me._Frame2_88.AccessibleName = Nothing
        resources.ApplyResources(Me._Frame2_88, "_Frame2_88")
        Me._Frame2_88.BackgroundImage = Nothing
        Me._Frame2_88.Controls.Add(Me.DateTimePicker2)
        Me._Frame2_88.Controls.Add(Me.DateTimePicker1)
        Me._Frame2_88.Controls.Add(Me.TimeSet_Command)
        Me._Frame2_88.Controls.Add(Me._Label68_0)
        Me._Frame2_88.Controls.Add(Me._Label68_1)
        Me._Frame2_88.ForeColor = System.Drawing.Color.Blue
        Me._Frame2_88.Name = "_Frame2_88"
        Me._Frame2_88.TabStop = False
        '
        'DateTimePicker2
        '
        Me.DateTimePicker2.AccessibleDescription = Nothing
        Me.DateTimePicker2.AccessibleName = Nothing
        resources.ApplyResources(Me.DateTimePicker2, "DateTimePicker2")
        Me.DateTimePicker2.BackgroundImage = Nothing
        Me.DateTimePicker2.CalendarFont = Nothing
        Me.DateTimePicker2.CustomFormat = Nothing
        Me.DateTimePicker2.Font = Nothing
        Me.DateTimePicker2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DateTimePicker2.Name = "DateTimePicker2"
        Me.DateTimePicker2.ShowUpDown = True
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.AccessibleDescription = Nothing
        Me.DateTimePicker1.AccessibleName = Nothing
        resources.ApplyResources(Me.DateTimePicker1, "DateTimePicker1")
        Me.DateTimePicker1.BackgroundImage = Nothing
        Me.DateTimePicker1.CalendarFont = Nothing
        Me.DateTimePicker1.Checked = False
        Me.DateTimePicker1.Font = Nothing
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Value = New Date(2010, 7, 12, 0, 0, 0, 0)
        '
        'TimeSet_Command
        '
        Me.TimeSet_Command.AccessibleDescription = Nothing
        Me.TimeSet_Command.AccessibleName = Nothing
        resources.ApplyResources(Me.TimeSet_Command, "TimeSet_Command")
        Me.TimeSet_Command.BackgroundImage = Nothing
        Me.TimeSet_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.TimeSet_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TimeSet_Command.Name = "TimeSet_Command"
        Me.TimeSet_Command.UseVisualStyleBackColor = True
        '
        '_Label68_0
        '
        Me._Label68_0.AccessibleDescription = Nothing
        Me._Label68_0.AccessibleName = Nothing
        resources.ApplyResources(Me._Label68_0, "_Label68_0")
        Me._Label68_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label68_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label68_0.Name = "_Label68_0"
        '
        '_Label68_1
        '
        Me._Label68_1.AccessibleDescription = Nothing
        Me._Label68_1.AccessibleName = Nothing
        resources.ApplyResources(Me._Label68_1, "_Label68_1")
        Me._Label68_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label68_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label68_1.Name = "_Label68_1"
        '
        '_Frame2_89
        '
        Me._Frame2_89.AccessibleDescription = Nothing
        Me._Frame2_89.AccessibleName = Nothing
        resources.ApplyResources(Me._Frame2_89, "_Frame2_89")
        Me._Frame2_89.BackgroundImage = Nothing
        Me._Frame2_89.Controls.Add(Me.PCTime_Command)
        Me._Frame2_89.ForeColor = System.Drawing.Color.Blue
        Me._Frame2_89.Name = "_Frame2_89"
        Me._Frame2_89.TabStop = False
        '
        'PCTime_Command
        '
        Me.PCTime_Command.AccessibleDescription = Nothing
        Me.PCTime_Command.AccessibleName = Nothing
        resources.ApplyResources(Me.PCTime_Command, "PCTime_Command")
        Me.PCTime_Command.BackgroundImage = Nothing
        Me.PCTime_Command.Cursor = System.Windows.Forms.Cursors.Default
        Me.PCTime_Command.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PCTime_Command.Name = "PCTime_Command"
        Me.PCTime_Command.UseVisualStyleBackColor = True
        '
        '_Frame2_90
        '
        Me._Frame2_90.AccessibleDescription = Nothing
        Me._Frame2_90.AccessibleName = Nothing
        resources.ApplyResources(Me._Frame2_90, "_Frame2_90")
        Me._Frame2_90.BackgroundImage = Nothing
        Me._Frame2_90.Controls.Add(Me._Label68_2)
        Me._Frame2_90.Controls.Add(Me.Date_Label)
        Me._Frame2_90.Controls.Add(Me._Label68_4)
        Me._Frame2_90.Controls.Add(Me.Time_Label)
        Me._Frame2_90.ForeColor = System.Drawing.Color.Blue
        Me._Frame2_90.Name = "_Frame2_90"
        Me._Frame2_90.TabStop = False
        '
        '_Label68_2
        '
        Me._Label68_2.AccessibleDescription = Nothing
        Me._Label68_2.AccessibleName = Nothing
        resources.ApplyResources(Me._Label68_2, "_Label68_2")
        Me._Label68_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label68_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label68_2.Name = "_Label68_2"
        '
        'Date_Label
        '
        Me.Date_Label.AccessibleDescription = Nothing
        Me.Date_Label.AccessibleName = Nothing
        resources.ApplyResources(Me.Date_Label, "Date_Label")
        Me.Date_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Date_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Date_Label.Name = "Date_Label"
        '
        '_Label68_4
        '
        Me._Label68_4.AccessibleDescription = Nothing
        Me._Label68_4.AccessibleName = Nothing
        resources.ApplyResources(Me._Label68_4, "_Label68_4")
        Me._Label68_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label68_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label68_4.Name = "_Label68_4"
        '
        'Time_Label
        '
        Me.Time_Label.AccessibleDescription = Nothing
        Me.Time_Label.AccessibleName = Nothing
        resources.ApplyResources(Me.Time_Label, "Time_Label")
        Me.Time_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Time_Label.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Time_Label.Name = "Time_Label"
        '
        'Timer1
        '
        '
        'Frm_Calibrate_DataTime
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Panel1)
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.Name = "Frm_Calibrate_DataTime"
        Me.Panel1.ResumeLayout(False)
        Me.Groupbox2.ResumeLayout(False)
        Me._Frame2_88.ResumeLayout(False)
        Me._Frame2_89.ResumeLayout(False)
        Me._Frame2_90.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents Groupbox2 As System.Windows.Forms.GroupBox
    Public WithEvents _Frame2_88 As System.Windows.Forms.GroupBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
    Public WithEvents TimeSet_Command As System.Windows.Forms.Button
    Public WithEvents _Label68_0 As System.Windows.Forms.Label
    Public WithEvents _Label68_1 As System.Windows.Forms.Label
    Public WithEvents _Frame2_89 As System.Windows.Forms.GroupBox
    Public WithEvents PCTime_Command As System.Windows.Forms.Button
    Public WithEvents _Frame2_90 As System.Windows.Forms.GroupBox
    Public WithEvents _Label68_2 As System.Windows.Forms.Label
    Public WithEvents Date_Label As System.Windows.Forms.Label
    Public WithEvents _Label68_4 As System.Windows.Forms.Label
    Public WithEvents Time_Label As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
