Imports HAT500

''' <summary>
''' The settings pages, opened from the main window's menu: each loads from IndataConfig and saves
''' back into it as states 5 and 6 make it; the rows' two view styles; the language switch.
''' </summary>
Public Class HAT500PageTests

    ''' <summary>
    ''' Opens a page through the main window's menu, as a user does; it becomes fr.
    ''' </summary>
    Private Shared Function Open(ByVal item As ToolStripMenuItem) As Form
        ' PerformClick runs the item's handler, which leaves the opened page in
        ' NorleNix.Common.fr. Callers assign the result straight to a page type, a narrowing that
        ' needs Option Strict Off.
        item.PerformClick()
        Return NorleNix.Common.fr
    End Function

    ''' <summary>
    ''' Toggles the page shown as state 5 (reload True) and state 6 (reload False) do.
    ''' </summary>
    Private Shared Sub Sync(ByVal reload As Boolean)
        ' ReadWriteFlag picks the direction: True loads the page from IndataConfig and False
        ' writes the page back. Switching Enabled off and on is the signal the page answers, so
        ' Sync acts only on whichever page is fr now.
        HAT500.Define.ReadWriteFlag = reload
        NorleNix.Common.fr.Enabled = False
        NorleNix.Common.fr.Enabled = True
    End Sub

    ''' <summary>
    ''' The timer page maps rows to slots out of order: cfg(6) feeds EditConfig_6, cfg(5) feeds
    ''' EditConfig_7 and cfg(7) feeds EditConfig_8, and the last two rows are hidden.
    ''' </summary>
    <Fact>
    Public Sub Timers_page_loads_and_saves_the_crossed_slots_and_hidden_rows()
        HatApp.ChooseModel("HAT520N")
        Dim f As Frm_Timers520 = Open(HatApp.Main().TimersToolStripMenuItem)
        ' cfg is the live IndataConfig array itself, so values set here are what Sync(True) loads,
        ' and Sync(False)'s writes show up in it.
        Dim cfg() As UInt16 = HAT500.Define.IndataConfig
        cfg(0) = 45 : cfg(2) = 125 : cfg(5) = 7 : cfg(6) = 35 : cfg(7) = 9
        Sync(True)
        Assert.Equal("45s", f.EditConfig_1.CView)
        Assert.Equal("2m 5s", f.EditConfig_3.CView)
        Assert.Equal(35L, f.EditConfig_6.CValue)
        ' This slot counts tenths of a second: 35 shows as 3.5s, and the 2.5 typed below is saved
        ' as 25.
        Assert.Equal("3.5s", f.EditConfig_6.CView)
        Assert.Equal(7L, f.EditConfig_7.CValue)
        Assert.Equal(9L, f.EditConfig_8.CValue)
        Assert.True(f.EditConfig_6.Visible)
        Assert.False(f.EditConfig_7.Visible Or f.EditConfig_8.Visible)
        ' A user's edit in the number box, in tenths of a second; the hidden row's edit from code.
        f.EditConfig_6.NumValue.Value = 2.5D
        Assert.Equal("2.5s", f.EditConfig_6.CView)
        ' A hidden row is still written back by Sync(False): cfg(5) becomes 4, while cfg(0),
        ' cfg(2) and cfg(7), untouched on the page, keep their loaded values.
        f.EditConfig_7.CValue = 4
        Sync(False)
        Assert.Equal({45US, 125US, 4US, 25US, 9US}, {cfg(0), cfg(2), cfg(5), cfg(6), cfg(7)})
    End Sub

    ''' <summary>
    ''' Offsets from PY_System locate these settings. A percentage row shows its value applied to
    ''' the rated row: 110% of 230V is 253V and 80% is 184V, and cfg(s + 6) = 90 shows as 1m 30s.
    ''' </summary>
    <Fact>
    Public Sub Voltage_and_frequency_pages_show_volts_and_hertz_and_save_back()
        HatApp.ChooseModel("HAT520N")
        Dim main As FrmMain = HatApp.Main()
        Dim s As Integer = HAT500.Define.PY_System
        Dim cfg() As UInt16 = HAT500.Define.IndataConfig
        Dim v As Frm_Voltage = Open(main.VoltageToolStripMenuItem)
        cfg(s + 1) = 230 : cfg(s + 3) = 1 : cfg(s + 4) = 110 : cfg(s + 6) = 90 : cfg(s + 8) = 80
        Sync(True)
        Assert.Equal("230V", v.EditConfig_1.CView)
        Assert.Equal("110%(253V)", v.EditConfig_2.CView)
        Assert.Equal("80%(184V)", v.EditConfig_5.CView)
        Assert.Equal("1m 30s", v.EditConfig_4.CView)
        Assert.True(v.CheckBox1.Checked)
        v.CheckBox1.Checked = False
        v.EditConfig_1.NumValue.Value = 220
        ' The percentage row recomputes from the edited rated value at once: 110% of 220V is 242V.
        Assert.Equal("110%(242V)", v.EditConfig_2.CView)
        Sync(False)
        Assert.Equal({220US, 0US, 110US}, {cfg(s + 1), cfg(s + 3), cfg(s + 4)})

        ' Opening this page makes it fr, so the next Sync calls act on it and no longer on the
        ' voltage page.
        Dim fq As Frm_Frequency = Open(main.FrequencyToolStripMenuItem)
        cfg(s + 2) = 500 : cfg(s + 11) = 0 : cfg(s + 12) = 110 : cfg(s + 15) = 1 : cfg(s + 16) = 90
        Sync(True)
        ' Frequency is held in tenths of a hertz: 500 shows as 50.0Hz and 110% of it as 55.0Hz,
        ' and the 60.0 typed below is saved as 600.
        Assert.Equal("50.0Hz", fq.EditConfig_1.CView)
        Assert.Equal("110%(55.0Hz)", fq.EditConfig_2.CView)
        Assert.Equal("90%(45.0Hz)", fq.EditConfig_5.CView)
        Assert.False(fq.CheckBox1.Checked)
        Assert.True(fq.CheckBox2.Checked)
        fq.EditConfig_1.NumValue.Value = 60.0D
        fq.CheckBox1.Checked = True
        Assert.Equal("110%(66.0Hz)", fq.EditConfig_2.CView)
        Sync(False)
        Assert.Equal({600US, 1US, 110US, 1US}, {cfg(s + 2), cfg(s + 11), cfg(s + 12), cfg(s + 15)})
    End Sub

    ''' <summary>
    ''' The BQ3H layout uses fixed slots: cfg(30) to cfg(33) hold the selected indexes of ComboBox1
    ''' to ComboBox4, cfg(16) is a percentage of the rated voltage in cfg(15), and cfg(20) is a
    ''' frequency in tenths, so 115% of 230V, which is 264.5V, shows as 264V.
    ''' </summary>
    <Fact>
    Public Sub System_page_of_BQ3H_loads_and_saves_its_lists()
        Try
            HatApp.ChooseModel("BQ3H")
            Dim f As Frm_System = Open(HatApp.Main().SystemToolStripMenuItem)
            Dim cfg() As UInt16 = HAT500.Define.IndataConfig
            cfg(15) = 230 : cfg(16) = 115 : cfg(20) = 550
            cfg(30) = 2 : cfg(31) = 1 : cfg(32) = 1 : cfg(33) = 0
            Sync(True)
            Assert.Equal(HAT500.ParaSet.SystemSet_C.Length, f.ComboBox1.Items.Count)
            Assert.Equal(HAT500.ParaSet.SystemSet_C(2), f.ComboBox1.Text)
            Assert.Equal({1, 1, 0}, {f.ComboBox2.SelectedIndex, f.ComboBox3.SelectedIndex, f.ComboBox4.SelectedIndex})
            Assert.Equal("115%(264V)", f.EditConfig_2.CView)
            Assert.Equal("55.0Hz", f.EditConfig_6.CView)
            f.ComboBox1.SelectedIndex = 0
            f.ComboBox4.SelectedIndex = 2
            f.EditConfig_6.NumValue.Value = 52.5D
            Sync(False)
            Assert.Equal({0US, 1US, 1US, 2US, 525US}, {cfg(30), cfg(31), cfg(32), cfg(33), cfg(20)})
        Finally
            ' Other tests assume the HAT520N layout, so the model is set back even when an
            ' assertion fails.
            HatApp.ChooseModel("HAT520N")
        End Try
    End Sub

    ''' <summary>
    ''' With CNTScale 10 and one decimal, the value 1234 stands for 123.4 seconds. The time style
    ''' splits it into minutes and seconds, and the normal style shows it plainly with its unit.
    ''' </summary>
    <Fact>
    Public Sub A_row_shows_scaled_time_or_the_number_with_its_decimals_and_unit()
        Using row As New EditConfig_ With {.CNTScale = 10, .CNumMax = 1000, .CTrackMax = 10000, .CNumPoint = 1, .CUnit = "s"}
            row.CViewStyle = EditConfig_.CVType.显示时间
            row.CValue = 1234
            Assert.Equal("2m 3.4s", row.CView)
            row.CViewStyle = EditConfig_.CVType.正常显示
            Assert.Equal("123.4s", row.CView)
        End Using
    End Sub

    ''' <summary>
    ''' Index 1 of ToolStripComboBox3 re-texts the open clock page and the menus. Pages opened
    ''' afterwards, such as the system page, come up in English with the English option list.
    ''' </summary>
    <Fact>
    Public Sub Language_switch_gives_English_texts_on_the_pages_and_the_clock()
        Dim main As FrmMain = HatApp.Main()
        Try
            HatApp.ChooseModel("BQ3H")
            Dim clock As Frm_Calibrate_DataTime = Open(main.ClockToolStripMenuItem)
            Assert.Equal("控制器时钟", clock.Groupbox2.Text)
            main.ToolStripComboBox3.SelectedIndex = 1
            Assert.Equal("Controller Clock", clock.Groupbox2.Text)
            Assert.Equal("Set to PC Time", clock.PCTime_Command.Text)
            Assert.Equal("Settings", main.SettingsToolStripMenuItem.Text)
            Dim sys As Frm_System = Open(main.SystemToolStripMenuItem)
            Assert.Equal("System Option", sys.GroupBox1.Text)
            Assert.Equal("Rated Voltage", sys.EditConfig_1.CName)
            Assert.Equal(HAT500.ParaSet.SystemSet_E(0), sys.ComboBox1.Items(0))
            ' The clock page is opened again because the system page has since become fr.
            ' Switching back to index 0 must then restore its Chinese text.
            clock = Open(main.ClockToolStripMenuItem)
            main.ToolStripComboBox3.SelectedIndex = 0
            Assert.Equal("控制器时钟", clock.Groupbox2.Text)
        Finally
            If main.ToolStripComboBox3.SelectedIndex <> 0 Then main.ToolStripComboBox3.SelectedIndex = 0
            HatApp.ChooseModel("HAT520N")
        End Try
    End Sub
End Class
