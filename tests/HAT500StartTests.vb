''' <summary>
''' HAT500 starts, connects and monitors the simulated HAT520N.
''' </summary>
Public Class HAT500StartTests

    <Fact>
    Public Sub Start_creates_the_port_sizes_the_tables_and_runs_the_state_machine()
        ' A fresh main window, as the program opens it.
        HAT500.My.MyProject.Forms.FrmMain = Nothing
        NorleNix.Common.COM = Nothing
        HAT500.Define.IndataConfig = Nothing
        Dim f As HAT500.FrmMain = HAT500.My.MyProject.Forms.FrmMain
        f.Show()
        Assert.NotNull(NorleNix.Common.COM)
        Assert.NotNull(NorleNix.Common.inPw)
        Assert.True(f.TmrMain.Enabled)
        Assert.Equal(CInt(HAT500.Define.Config_Count), HAT500.Define.IndataConfig.Length)
        Assert.Equal(HAT500.Define.IndataConfig.Length, HAT500.Define.ModConfig.Length)
        Assert.Equal(43, HAT500.Define.RealTimeData.Length)
        f.TmrMain.Enabled = False
    End Sub

    <Fact>
    Public Sub Monitors_the_controller_over_a_pty()
        HatApp.ChooseModel("HAT520N")
        Using link As New SimPort("hat520n.txt")
            HatApp.ChoosePort(link.PortName)
            NorleNix.Common.ContrMonitorName = ""
            HatApp.Ticks(12)
            Assert.Equal("HAT520N", NorleNix.Common.ContrMonitorName)
            Assert.Equal("V3.0", NorleNix.Common.ContrMonitorSofVersion)
            Assert.Equal(228, CInt(HAT500.Define.RealTimeData(5)))
            Assert.Equal(222, CInt(HAT500.Define.RealTimeData(28)))
        End Using
    End Sub
End Class
