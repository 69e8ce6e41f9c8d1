''' <summary>
''' The MDI main window. Its timer runs MainF.HAT560_Main; its tool strip chooses the model, the
''' port and the language, each kept by SaveConfig; its menu sends commands and opens each page as
''' an MDI child, which then becomes fr.
''' </summary>
Public Class FrmMain
    ' Set while the form fills its tool strip, so those selections are not taken as the user's.
    Private Filling As Boolean = True

    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' COM and inPw are never created by the library; Works needs COM. It is named COM1 as on
        ' Windows (Mono names it /dev/ttyS0), so that OpenCom keeps quiet for the default setting.
        NorleNix.Common.COM = New System.IO.Ports.SerialPort("COM1")
        NorleNix.Common.inPw = New NorleNix.InPW
        NorleNix.Common.Frm_MDI = Me
        NorleNix.Common.ProgressBar = ToolStripProgressBar1
        NorleNix.Common.ButtonCancel = Button1
        Works()
        InitArrays()
        Common.OpenCom()
        ToolStripComboBox1.SelectedItem = InitValue(0)
        ToolStripComboBox2.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames())
        ToolStripComboBox2.Items.Add("USB")
        ToolStripComboBox2.Text = InitValue(2)
        Linguister()
        changeLanguage(IIf(InitValue(1) = 1, "en", "zh-CN"), Me)
        Filling = False
        ShowFirstPage()
    End Sub

    ''' <summary>
    ''' Shows the first settings page of the model in InitValue(0) and enables only that model's
    ''' pages: BQ3H has the system and clock pages (IndataConfig 15 to 33, ZJDataTime), the other
    ''' models the timer, voltage, frequency and voltage calibration pages (PY_ offsets,
    ''' RealTimeData 27 and 28). The event log serves both.
    ''' </summary>
    Private Sub ShowFirstPage()
        Dim isBQ3H As Boolean = (InitValue(0) = "BQ3H")
        SystemToolStripMenuItem.Enabled = isBQ3H
        ClockToolStripMenuItem.Enabled = isBQ3H
        TimersToolStripMenuItem.Enabled = Not isBQ3H
        VoltageToolStripMenuItem.Enabled = Not isBQ3H
        FrequencyToolStripMenuItem.Enabled = Not isBQ3H
        VoltCalibrateToolStripMenuItem.Enabled = Not isBQ3H
        If isBQ3H Then
            ShowPage(Frm_System)
        Else
            ShowPage(Frm_Timers520)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the shared tables: IndataConfig and ModConfig get the defaults of the model in
    ''' InitValue(0), and JZSJData, ZJDataTime and RealTimeData the lengths states 2 and 9 copy.
    ''' </summary>
    Private Sub InitArrays()
        If InitValue(0) = "BQ3H" Then
            IndataConfig_Init()
            Fun_Name_init()
        Else
            IndataConfig_Init520()
            Fun_Name_init520()
        End If
        Define.IndataConfig = Define.InitConfig.Clone()
        Define.ModConfig = Define.InitConfig.Clone()
        ReDim Define.JZSJData(14)
        ReDim Define.ZJDataTime(19)
        ReDim Define.RealTimeData(42)
    End Sub

    ''' <summary>
    ''' Opens a page as an MDI child and makes it fr, the page that states 5 and 6 reload and save.
    ''' The page shown before is closed, which saves its edits into IndataConfig.
    ''' </summary>
    Private Sub ShowPage(ByVal page As Form)
        If NorleNix.Common.fr IsNot page AndAlso NorleNix.Common.fr.MdiParent Is Me Then NorleNix.Common.fr.Close()
        page.MdiParent = Me
        page.WindowState = FormWindowState.Maximized
        page.Show()
        page.Activate()
        NorleNix.Common.fr = page
    End Sub

    Private Sub Linguister()
        ' 0 selects Chinese texts; any other value selects English.
        Dim chinese As Boolean = (InitValue(1) = 0)
        CommandToolStripMenuItem.Text = IIf(chinese, "操作", "Commands")
        ReadConfigToolStripMenuItem.Text = IIf(chinese, "读取配置", "Read Settings")
        WriteConfigToolStripMenuItem.Text = IIf(chinese, "写入配置", "Write Settings")
        Close1ToolStripMenuItem.Text = IIf(chinese, "一路合闸", "Close 1#")
        Close2ToolStripMenuItem.Text = IIf(chinese, "二路合闸", "Close 2#")
        AutoManualToolStripMenuItem.Text = IIf(chinese, "自动/手动", "Auto/Manual")
        UploadPictureToolStripMenuItem.Text = IIf(chinese, "上传图片", "Upload Picture")
        SettingsToolStripMenuItem.Text = IIf(chinese, "参数设置", "Settings")
        TimersToolStripMenuItem.Text = IIf(chinese, "定时器", "Timers")
        SystemToolStripMenuItem.Text = IIf(chinese, "系统", "System")
        VoltageToolStripMenuItem.Text = IIf(chinese, "电压", "Voltage")
        FrequencyToolStripMenuItem.Text = IIf(chinese, "频率", "Frequency")
        EventLogToolStripMenuItem.Text = IIf(chinese, "事件记录", "Event Log")
        CalibrateToolStripMenuItem.Text = IIf(chinese, "校准", "Calibration")
        ClockToolStripMenuItem.Text = IIf(chinese, "时钟校准", "Clock")
        VoltCalibrateToolStripMenuItem.Text = IIf(chinese, "电压校准", "Voltage")
        ToolStripLabel1.Text = IIf(chinese, "型号", "Model")
        ToolStripLabel2.Text = IIf(chinese, "端口", "Port")
        ToolStripLabel3.Text = IIf(chinese, "语言", "Language")
        Dim keep As Boolean = Filling
        Filling = True
        ToolStripComboBox3.Items.Clear()
        ToolStripComboBox3.Items.AddRange(IIf(chinese, Language_C, Language_E))
        ToolStripComboBox3.SelectedIndex = IIf(chinese, 0, 1)
        Filling = keep
    End Sub

    Private Sub TmrMain_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TmrMain.Tick
        ' The receive loops pump messages, so the timer rests while a step runs; otherwise a tick
        ' would start the next step inside it.
        TmrMain.Enabled = False
        Try
            MainF.HAT560_Main()
        Finally
            TmrMain.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Stops WriteConfig at its next unchanged word.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Define.CancelFlag = 0
    End Sub

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        If Filling Then Exit Sub
        ' The page shown saves into the old tables as it closes, before they are sized anew.
        If NorleNix.Common.fr.MdiParent Is Me Then NorleNix.Common.fr.Close()
        InitValue(0) = ToolStripComboBox1.Text
        InitArrays()
        SaveConfig()
        ShowFirstPage()
    End Sub

    ''' <summary>
    ''' A port picked from the list, or typed and ended with Enter or by leaving the box, is kept
    ''' and opened; "USB" selects the USB link.
    ''' </summary>
    Private Sub ToolStripComboBox2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged, ToolStripComboBox2.Leave
        If Filling Or ToolStripComboBox2.Text = "" Then Exit Sub
        InitValue(2) = ToolStripComboBox2.Text
        SaveConfig()
        Common.OpenCom()
    End Sub

    Private Sub ToolStripComboBox2_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ToolStripComboBox2.KeyDown
        If e.KeyCode = Keys.Enter Then ToolStripComboBox2_SelectedIndexChanged(sender, e)
    End Sub

    Private Sub ToolStripComboBox3_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        If Filling Then Exit Sub
        InitValue(1) = ToolStripComboBox3.SelectedIndex
        NorleNix.Common.Language = InitValue(1)
        SaveConfig()
        changeLanguage(IIf(InitValue(1) = 1, "en", "zh-CN"), Me)
        Linguister()
    End Sub

    Private Sub ReadConfigToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReadConfigToolStripMenuItem.Click
        ComCmd.RConfig = True
    End Sub

    Private Sub WriteConfigToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WriteConfigToolStripMenuItem.Click
        If MsgBox(Info(ParaSet.info_Text.确认将配置写入模块_非专业人员请勿操作), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Info(ParaSet.info_Text.提示)) = MsgBoxResult.Yes Then
            ComCmd.WConfig = True
        End If
    End Sub

    ' State 4 writes coil RemoteControl - 1, so each command is its HAT520_Fun05 member plus 1.
    Private Sub Close1ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Close1ToolStripMenuItem.Click
        ComCmd.RemoteControl = HAT520_Fun05.遥控一路合闸 + 1
    End Sub

    Private Sub Close2ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Close2ToolStripMenuItem.Click
        ComCmd.RemoteControl = HAT520_Fun05.遥控二路合闸 + 1
    End Sub

    Private Sub AutoManualToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AutoManualToolStripMenuItem.Click
        ComCmd.RemoteControl = HAT520_Fun05.自动手动模式 + 1
    End Sub

    Private Sub UploadPictureToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UploadPictureToolStripMenuItem.Click
        Using dlg As New OpenFileDialog
            dlg.Filter = "Image|*.bmp;*.png;*.jpg;*.gif|*.*|*.*"
            If dlg.ShowDialog(Me) = DialogResult.OK Then SendPicture(New Bitmap(dlg.FileName))
        End Using
    End Sub

    ''' <summary>
    ''' Keeps the picture in userPagePic, fills PicData from it and asks state 11 to write it. The
    ''' screen is 132 columns by 64 lines: bit n of PicData(r, c) is the pixel at x = c, y = 8r + n,
    ''' set when that pixel is dark. Pixels past the picture's edge, or mostly transparent, are
    ''' light.
    ''' </summary>
    Friend Sub SendPicture(ByVal pic As Bitmap)
        NorleNix.Common.userPagePic = pic
        For r As Integer = 0 To Define.PicData.GetLength(0) - 1
            For c As Integer = 0 To Define.PicData.GetLength(1) - 1
                Dim b As Byte = 0
                For n As Integer = 0 To 7
                    If c < pic.Width And r * 8 + n < pic.Height Then
                        Dim px As Color = pic.GetPixel(c, r * 8 + n)
                        If px.A >= 128 And px.GetBrightness() < 0.5 Then b = b Or (1 << n)
                    End If
                Next
                Define.PicData(r, c) = b
            Next
        Next
        ComCmd.WritePicture = True
    End Sub

    Private Sub TimersToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TimersToolStripMenuItem.Click
        ShowPage(Frm_Timers520)
    End Sub

    Private Sub SystemToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SystemToolStripMenuItem.Click
        ShowPage(Frm_System)
    End Sub

    Private Sub VoltageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VoltageToolStripMenuItem.Click
        ShowPage(Frm_Voltage)
    End Sub

    Private Sub FrequencyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FrequencyToolStripMenuItem.Click
        ShowPage(Frm_Frequency)
    End Sub

    Private Sub EventLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EventLogToolStripMenuItem.Click
        ShowPage(Frm_Event)
    End Sub

    Private Sub ClockToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClockToolStripMenuItem.Click
        ShowPage(Frm_Calibrate_DataTime)
    End Sub

    Private Sub VoltCalibrateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VoltCalibrateToolStripMenuItem.Click
        ShowPage(Frm_Calibrate_VoltCurrent520)
    End Sub
End Class
