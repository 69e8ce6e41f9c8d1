''' <summary>
''' HAT500 starts, connects and monitors the simulated HAT520N.
''' </summary>
Public Class HAT500StartTests

    <Fact>
    Public Sub Start_creates_the_port_sizes_the_tables_and_polls_the_kept_port()
        ' The ticks overwrite the reported firmware version, so it is saved here and restored in
        ' Finally.
        Dim version As String = NorleNix.Common.ContrMonitorSofVersion
        Using link As New SimPort("hat520n.txt")
            Try
                ' A fresh main window, as the program opens it, for the saved model and port.
                HAT500.My.MySettings.Default.ModName = "HAT520N"
                HAT500.My.MySettings.Default.COM = link.PortName
                ' Setting My.Forms' FrmMain to Nothing discards the shared window, so the next
                ' access builds and loads a new one. The cleared port, error flag and table make
                ' that load do its start-up work for the saved model and port.
                HAT500.My.MyProject.Forms.FrmMain = Nothing
                NorleNix.Common.COM = Nothing
                NorleNix.Common.Com_Err = True
                HAT500.Define.IndataConfig = Nothing
                Dim f As HAT500.FrmMain = HAT500.My.MyProject.Forms.FrmMain
                f.Show()
                Assert.NotNull(NorleNix.Common.inPw)
                Assert.True(f.TmrMain.Enabled)
                ' The timer is stopped right after the load started it, so only the test's own
                ' ticks reach the controller.
                f.TmrMain.Enabled = False
                Assert.Equal(CInt(HAT500.Define.Config_Count), HAT500.Define.IndataConfig.Length)
                Assert.Equal(HAT500.Define.IndataConfig.Length, HAT500.Define.ModConfig.Length)
                ' The table holds 43 live values, indexes 0 to 42, the same size that Monitors
                ' gives with ReDim.
                Assert.Equal(43, HAT500.Define.RealTimeData.Length)
                ' No port is chosen: the ticks talk to the controller on the kept one.
                NorleNix.Common.ContrMonitorName = ""
                HatApp.Ticks(12)
                Assert.True(NorleNix.Common.COM.IsOpen)
                Assert.Equal("HAT520N", NorleNix.Common.ContrMonitorName)
            Finally
                NorleNix.Common.ContrMonitorSofVersion = version
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Monitors_the_controller_over_a_pty()
        Using link As New SimPort("hat520n.txt")
            Monitors(link.PortName)
        End Using
    End Sub

    <Fact>
    Public Sub Monitors_the_controller_over_usb()
        ' The USB stub device is fed from the same seed file, so both transports must give the
        ' same readings. It is removed in Finally so that later tests see no device.
        Stubs.UsbHid.Device = New Stubs.Controller(SimPort.SeedPath("hat520n.txt"))
        Try
            Monitors("USB")
        Finally
            Stubs.UsbHid.Device = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' After the port is chosen, ticks of HAT560_Main fill the model, version and live data.
    ''' </summary>
    Private Sub Monitors(ByVal port As String)
        Dim version As String = NorleNix.Common.ContrMonitorSofVersion
        Try
            HatApp.ChooseModel("HAT520N")
            HatApp.ChoosePort(port)
            NorleNix.Common.ContrMonitorName = ""
            NorleNix.Common.ContrMonitorSofVersion = ""
            ' ReDim zeroes the 43 live values, so 228 and 222 can only come from the controller's
            ' replies during the ticks.
            ReDim HAT500.Define.RealTimeData(42)
            HatApp.Ticks(12)
            Assert.Equal("HAT520N", NorleNix.Common.ContrMonitorName)
            Assert.Equal("V3.0", NorleNix.Common.ContrMonitorSofVersion)
            Assert.Equal(228, CInt(HAT500.Define.RealTimeData(5)))
            Assert.Equal(222, CInt(HAT500.Define.RealTimeData(28)))
        Finally
            NorleNix.Common.ContrMonitorSofVersion = version
        End Try
    End Sub

    ''' <summary>
    ''' SaveConfig stores the settings, and ReadInitValue loads them back over the scribbled values,
    ''' returning the password both in OperatePW(0, 1) and in InitValue(4). Finally saves again so
    ''' the stored file keeps the original password.
    ''' </summary>
    <Fact>
    Public Sub Settings_are_kept_across_SaveConfig_and_ReadInitValue()
        HatApp.Main()
        Dim pw As String = NorleNix.Common.OperatePW(0, 1)
        Dim model As String = NorleNix.Common.InitValue(0)
        Try
            NorleNix.Common.OperatePW(0, 1) = "2468"
            HAT500.Common.SaveConfig()
            NorleNix.Common.InitValue(0) = "BQ1"
            NorleNix.Common.InitValue(4) = "0"
            NorleNix.Common.OperatePW(0, 1) = "0"
            HAT500.Common.ReadInitValue()
            Assert.Equal(model, NorleNix.Common.InitValue(0))
            Assert.Equal("2468", NorleNix.Common.InitValue(4))
            Assert.Equal("2468", NorleNix.Common.OperatePW(0, 1))
        Finally
            NorleNix.Common.InitValue(0) = model
            NorleNix.Common.OperatePW(0, 1) = pw
            HAT500.Common.SaveConfig()
        End Try
    End Sub
End Class
