Imports HAT500.ParaSet

''' <summary>
''' HAT500's commands against the simulated HAT520N, each started from its menu or button and run by
''' the ticks of HAT560_Main: read and write settings, read and clear the event log, a remote
''' command.
''' </summary>
Public Class HAT500CommandTests
    Implements IDisposable
    ' The password typed into the password dialog, and the texts of the message boxes shown.
    Private Pw As String = ""
    Private ReadOnly Shown As New List(Of String)
    Private ReadOnly Power As Byte = NorleNix.Common.OperatePower
    Private ReadOnly Version As String = NorleNix.Common.ContrMonitorSofVersion
    Private Dialogs As Timer
    Private Link As SimPort
    Private Page As Form, Hook As EventHandler

    Public Sub Dispose() Implements IDisposable.Dispose
        If Dialogs IsNot Nothing Then Dialogs.Dispose()
        If Page IsNot Nothing Then RemoveHandler Page.EnabledChanged, Hook
        If Link IsNot Nothing Then Link.Dispose()
        NorleNix.Common.OperatePower = Power
        NorleNix.Common.ContrMonitorSofVersion = Version
        HatApp.ChooseModel("HAT520N")
    End Sub

    ''' <summary>
    ''' The main window on HAT520N, connected by a full cycle to a new simulated controller; from
    ''' now on every dialog is answered: the password dialog gets Pw and OK, a message box is
    ''' answered Yes where it asks, else closed, and its text kept in Shown.
    ''' </summary>
    Private Function Connect() As Stubs.Controller
        Dialogs = New Timer With {.Interval = 100}
        AddHandler Dialogs.Tick, Sub()
                                     For Each f As Form In Application.OpenForms
                                         If Not f.Visible Then Continue For
                                         If TypeOf f Is NorleNix.InPW Then
                                             f.Controls.Find("TextBox1", True)(0).Text = Pw
                                             Click(f, "Button1")
                                             Exit For
                                         ElseIf f.GetType().Name = "MessageBoxForm" Then
                                             Shown.Add(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                             Dim yes As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "Yes")
                                             If yes Is Nothing Then f.Close() Else yes.PerformClick()
                                             Exit For
                                         End If
                                     Next
                                 End Sub
        Dialogs.Start()
        HatApp.Main()
        HatApp.ChooseModel("HAT520N")
        Link = New SimPort("hat520n.txt")
        HatApp.ChoosePort(Link.PortName)
        HatApp.Ticks(12)
        Return Link.Sim
    End Function

    ''' <summary>
    ''' Asserts the message boxes shown since the last call, in order.
    ''' </summary>
    Private Sub Said(ByVal ParamArray texts() As info_Text)
        Assert.Equal(texts.Select(Function(x) HAT500.Common.Info(x)), Shown)
        Shown.Clear()
    End Sub

    ''' <summary>
    ''' Shows the timers page and reads the settings into it.
    ''' </summary>
    Private Function ReadSettings() As HAT500.Frm_Timers520
        HatApp.Main().TimersToolStripMenuItem.PerformClick()
        HatApp.Main().ReadConfigToolStripMenuItem.PerformClick()
        HatApp.Ticks(11)
        Return NorleNix.Common.fr
    End Function

    ''' <summary>
    ''' Runs act inside the write (Button1 shown), after its own read of the controller, as the page
    ''' shown hands over its edits.
    ''' </summary>
    Private Sub DuringWrite(ByVal act As Action)
        Page = NorleNix.Common.fr
        Hook = Sub()
                   If Not Page.Enabled And HatApp.Main().Button1.Visible Then act()
               End Sub
        AddHandler Page.EnabledChanged, Hook
    End Sub

    ''' <summary>
    ''' Writes the settings from the menu, answering Yes, with rights 0 so that Pw decides.
    ''' </summary>
    Private Sub WriteSettings()
        NorleNix.Common.OperatePower = 0
        HatApp.Main().WriteConfigToolStripMenuItem.PerformClick()
        HatApp.Ticks(11)
    End Sub

    <Fact>
    Public Sub Read_settings_fills_IndataConfig_and_the_page_only_for_the_model_connected()
        Dim sim As Stubs.Controller = Connect()
        sim.Registers(1000) = 25 : sim.Registers(1101) = 231 : sim.Registers(1501) = 17 : sim.Registers(1603) = 0
        Dim timers As HAT500.Frm_Timers520 = ReadSettings()
        Said(info_Text.读取配置完成)
        Dim c() As UInt16 = HAT500.Define.IndataConfig
        Assert.Equal({25, 12, 231, 8, 17, 1, 0}, {c(0), c(1), c(13), c(35), c(36), c(37), c(40)}.Select(Function(v) CInt(v)))
        Assert.Equal(25L, timers.EditConfig_1.CValue)
        ' Another model chosen: its defaults stay and nothing is read.
        HatApp.ChooseModel("HAT530N")
        HatApp.Main().ReadConfigToolStripMenuItem.PerformClick()
        HatApp.Ticks(11)
        Said(info_Text.请选择正确的控制器型号)
        Assert.Equal(HAT500.Define.InitConfig, HAT500.Define.IndataConfig)
    End Sub

    <Fact>
    Public Sub Write_settings_sends_only_the_words_that_differ_from_the_controller()
        Dim sim As Stubs.Controller = Connect()
        Dim timers As HAT500.Frm_Timers520 = ReadSettings()
        ' One word edited on the page shown, one in each other block as its page stores it, and one
        ' changed on the controller since the read.
        timers.EditConfig_1.CValue = 11
        Dim c() As UInt16 = HAT500.Define.IndataConfig
        c(HAT500.Define.PY_System + 1) = 221 : c(HAT500.Define.PY_Output + 1) = 17 : c(HAT500.Define.PY_Module + 3) = 0
        sim.Registers(1002) = 31
        ' Words the write leaves alone keep what the controller holds after the write's own read.
        DuringWrite(Sub()
                        For Each r As Integer In {1001, 1100, 1500, 1600}
                            sim.Registers(r) = 999
                        Next
                    End Sub)
        Pw = NorleNix.Common.OperatePW(0, 0)
        Shown.Clear()
        WriteSettings()
        Said(info_Text.确认将配置写入模块_非专业人员请勿操作, info_Text.模块配置写入完成)
        Dim regs() As Integer = {1000, 1002, 1101, 1501, 1603, 1001, 1100, 1500, 1600}
        Assert.Equal({11, 30, 221, 17, 0, 999, 999, 999, 999}, regs.Select(Function(r) CInt(sim.Registers(r))))
    End Sub

    <Fact>
    Public Sub Write_settings_writes_nothing_after_a_wrong_password_or_Button1()
        Dim sim As Stubs.Controller = Connect()
        ReadSettings().EditConfig_1.CValue = 11
        sim.Registers(1002) = 31
        Pw = "wrong"
        Shown.Clear()
        WriteSettings()
        Said(info_Text.确认将配置写入模块_非专业人员请勿操作, info_Text.密码错误或无权操作)
        Assert.Equal({10, 31}, {sim.Registers(1000), sim.Registers(1002)}.Select(Function(v) CInt(v)))
        ' Button1 pressed while the write runs.
        DuringWrite(Sub() HatApp.Main().Button1.PerformClick())
        Pw = NorleNix.Common.OperatePW(1, 0)
        WriteSettings()
        Said(info_Text.确认将配置写入模块_非专业人员请勿操作, info_Text.写入数据失败)
        Assert.Equal({10, 31}, {sim.Registers(1000), sim.Registers(1002)}.Select(Function(v) CInt(v)))
        Assert.Equal(11, CInt(HAT500.Define.IndataConfig(0)))
        Assert.Equal(1, CInt(HAT500.Define.CancelFlag))
    End Sub

    <Fact>
    Public Sub A_read_longer_than_a_chunk_keeps_every_chunk_and_fails_when_one_is_lost()
        Dim sim As Stubs.Controller = Connect()
        For r As Integer = 0 To 129
            sim.Registers(r) = r + 1
        Next
        ' The first chunk's three replies spoiled: the second chunk arrives, yet the read fails.
        Link.Line.SpoilNext(0, 1, 2)
        Assert.False(HAT500.Common.ReadWriteData(NorleNix.Common.ModAddr, 3, 0, 130))
        ' Two spoiled replies in each chunk: each chunk has its own three tries.
        Link.Line.SpoilNext(0, 1, 3, 4)
        Assert.True(HAT500.Common.ReadWriteData(NorleNix.Common.ModAddr, 3, 0, 130))
        Assert.Equal(Enumerable.Range(1, 130), HAT500.Define.InData.Take(130).Select(Function(v) CInt(v)))
    End Sub

    ''' <summary>
    ''' Reads the log from the event page and returns the grid's rows as their cells' texts.
    ''' </summary>
    Private Function ReadLog() As List(Of String())
        HatApp.Main().EventLogToolStripMenuItem.PerformClick()
        HAT500.My.MyProject.Forms.Frm_Event.Button1.PerformClick()
        HatApp.Ticks(11)
        Dim rows As IEnumerable(Of DataGridViewRow) = HAT500.My.MyProject.Forms.Frm_Event.DataGridView1.Rows.Cast(Of DataGridViewRow)()
        Return rows.Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Select(Function(x) CStr(x.Value)).ToArray()).ToList()
    End Function

    <Fact>
    Public Sub Event_log_fills_the_grid_newest_first_with_the_texts_of_the_firmware()
        Dim sim As Stubs.Controller = Connect()
        sim.Events(2)(16) = 2
        sim.Version = "V2.9"
        HatApp.Ticks(11)
        Dim rows As List(Of String()) = ReadLog()
        Said(info_Text.读历史记录成功)
        Assert.Equal(4, rows.Count)
        Dim nl As String = vbCrLf
        Assert.Equal({"2024/04/02" & nl & "17:46:30", "UA1=230" & nl & "UB1=231" & nl & "UC1=229", "UA2=230" & nl & "UB2=229" & nl & "UC2=231", "49.9", "50.0", "A电源合闸", "A电源正常", "B电源正常"}, rows(0))
        Assert.Equal("2024/03/15" & nl & "08:30:45", rows(3)(0))
        Assert.Equal({"A电源分闸", "B电源合闸", "A电源合闸"}, rows.Skip(1).Select(Function(r) r(5)))
        ' Below 2.9 the codes have no open events.
        sim.Version = "V2.8"
        HatApp.Ticks(11)
        rows = ReadLog()
        Said(info_Text.读历史记录成功)
        Assert.Equal({"A电源合闸失败", "B电源合闸", "A电源合闸"}, rows.Skip(1).Select(Function(r) r(5)))
    End Sub

    <Fact>
    Public Sub Clearing_the_log_empties_the_controller_log_and_the_grid()
        Dim sim As Stubs.Controller = Connect()
        Assert.Equal(4, ReadLog().Count)
        Shown.Clear()
        NorleNix.Common.OperatePower = 0
        Pw = NorleNix.Common.OperatePW(0, 1)
        HAT500.My.MyProject.Forms.Frm_Event.Button2.PerformClick()
        HatApp.Ticks(11)
        Said(info_Text.清除历史记录提示, info_Text.清除历史记录成功)
        Assert.Equal(0, sim.Events.Count)
        Assert.Equal(0, HAT500.My.MyProject.Forms.Frm_Event.DataGridView1.RowCount)
    End Sub

    <Fact>
    Public Sub Remote_command_sets_its_coil_when_the_password_allows()
        Dim sim As Stubs.Controller = Connect()
        NorleNix.Common.OperatePower = 0
        Pw = "wrong"
        HatApp.Main().Close1ToolStripMenuItem.PerformClick()
        HatApp.Ticks(11)
        Assert.False(sim.Coils(0))
        Pw = NorleNix.Common.OperatePW(1, 0)
        HatApp.Main().Close1ToolStripMenuItem.PerformClick()
        HatApp.Ticks(11)
        Assert.True(sim.Coils(0))
        Assert.Empty(Shown)
    End Sub
End Class
