' Runs the serial-link work cycle for the controller: each call to HAT560_Main advances WorkNum by
' one and performs a single step, from opening the port and polling live values to reading or
' writing configuration, remote control, event logs, stored tables and a picture. Most steps do
' nothing unless their ComCmd flag is set, so other code requests an operation by setting a flag
' and the cycle serves it when that step comes round; a pending WriteJZData jumps straight to step
' 10. A failed exchange sets WorkNum to 0, so the next call runs step 1 again, reopening the port
' and clearing most pending commands. ReadConfig and WriteConfig do the bulk transfers for steps 5
' and 6 and share InData, ModConfig and IndataConfig with them.
Imports NorleNix.Common
Module MainF
    Sub HAT560_Main()
        ' k is the loop index reused by every step below.
        Dim k As Integer = 0

        ' WorkNum persists between calls and is incremented before the Select. Example: after step
        ' 11 it becomes 12, hits Case Else and is set to 1, so the next call runs step 2; step 1
        ' is reached only when WorkNum was 0.
        WorkNum += 1
        ' A queued table write takes priority: whatever step was due, this call runs step 10, and
        ' the following call continues at 11.
        If ComCmd.WriteJZData > 0 Then WorkNum = 10
        Select Case WorkNum
            Case 1
                ' Clearing the command flags discards requests left over from before a failure;
                ' RModeConfig is set so that step 3 reads the module configuration on the first
                ' pass.
                ComCmd.RConfig = False
                ComCmd.WConfig = False
                ComCmd.RData = 0
                ComCmd.RModeConfig = True
                ComCmd.WriteJZData = 0
                ComCmd.RemoteControl = 0
                ComCmd.WritePicture = False
                ' While Com_Err is set the port is not opened and WorkNum returns to 0, so this
                ' step repeats on every call until the error clears.
                If Not Com_Err Then
                    If Not Common.OpenCom("") Then
                        WorkNum = 0
                        Exit Select
                    End If
                Else
                    WorkNum = 0
                End If
                HAT500.FrmMain.ToolStripProgressBar1.Visible = False
            Case 2
                ' A failed identification stores "XXX" as the controller name, which step 9 checks
                ' to skip its reads.
                If Common.ReadMoudleInfo() = False Then
                    WorkNum = 0
                    ContrMonitorName = "XXX"
                Else
                    If ContrMonitorName = "BQ3H" Then
                        ' For the first model, 20 words from JianKongAddr become RealTimeData,
                        ' then 64 bits are read with function 1 from address 0.
                        If Common.ReadWriteData(ModAddr, 3, Mod_ComProtocol.JianKongAddr, 20, 0) = 0 Then
                            WorkNum = 0
                        Else
                            ReDim Define.RealTimeData(19)
                            For k = 0 To 19
                                Define.RealTimeData(k) = Define.InData(k)
                            Next
                            If Common.ReadWriteData(ModAddr, 1, 0, 64, 0) = 0 Then
                                WorkNum = 0
                            Else
                                ReDim BitData(3)
                                For k = 0 To 3
                                    ' Each of the first four words is byte-swapped: for &H1234,
                                    ' (&H34 << 8) + &H12 gives &H3412.
                                    BitData(k) = ((Define.InData(k) And &HFF) << 8) + (Define.InData(k) >> 8)
                                Next
                            End If
                        End If
                    Else
                        ' Other models read Monitor.总数 words from Addr_Monitor and keep the first
                        ' 43 in RealTimeData.
                        If Common.ReadWriteData(ModAddr, 3, Addr_Monitor, Monitor.总数, 0) = 0 Then
                            WorkNum = 0
                        Else
                            ReDim Define.RealTimeData(42)
                            For k = 0 To 42
                                Define.RealTimeData(k) = Define.InData(k)
                            Next
                        End If
                    End If
                End If
            Case 3 '读取模块配置 参数  
                ' RModeConfig is set in step 1 and cleared here even on failure, so this read runs
                ' once per reconnect; step 5 waits until it is cleared.
                If ComCmd.RModeConfig = True Then
                    If Common.ReadModConfig(False, False) = False Then
                        WorkNum = 0
                    Else
                        ' ModConfig holds the values last read from the module; WriteConfig uses
                        ' it as the baseline for what has changed.
                        Array.Copy(Define.InData, ModConfig, ModConfig.Length)
                    End If
                    HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                    ComCmd.RModeConfig = False
                End If
            Case 4
                If ComCmd.RemoteControl Then
                    ' Levels 0 and 3 are prompted for a password through InPW; only 1, 2, 4 and 5
                    ' may send, and otherwise the request is cleared unsent.
                    If OperatePower = 0 Or OperatePower = 3 Then InPW.ShowDialog()
                    If OperatePower = 1 Or OperatePower = 2 Or OperatePower = 4 Or OperatePower = 5 Then
                        If RemoteContorlFlag = 0 Then
                            ' RemoteControl holds a one-based point number, so point 3 writes
                            ' address 2; function 5 sends 0 while RemoteContorlFlag is 0 and
                            ' &HFF00 afterwards, the Modbus single-coil off and on values.
                            If (Common.ReadWriteData(ModAddr, 5, ComCmd.RemoteControl - 1, 0, 0)) = 0 Then
                                WorkNum = 0
                                Exit Select
                            End If
                        Else
                            If (Common.ReadWriteData(ModAddr, 5, ComCmd.RemoteControl - 1, &HFF00, 0)) = 0 Then
                                WorkNum = 0
                                Exit Select
                            End If
                        End If
                    End If
                    ' From here on every remote command writes &HFF00.
                    RemoteContorlFlag = 1
                    ComCmd.RemoteControl = 0
                End If
            Case 5
                If ComCmd.RConfig = True Then
                    If ComCmd.RModeConfig = False Then
                        HAT500.FrmMain.ToolStripProgressBar1.Value = 50
                        ' The read proceeds only when the connected controller name matches
                        ' InitValue(0); otherwise the request is dropped, and Exit Sub leaves
                        ' WorkNum at 5 so the next call runs step 6.
                        If ContrMonitorName <> InitValue(0) Then
                            ComCmd.RConfig = False
                            HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                            MsgBox(Common.Info(ParaSet.info_Text.请选择正确的控制器型号), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                            Exit Sub
                        End If
                        If ReadConfig() Then
                            HAT500.FrmMain.ToolStripProgressBar1.Value = 100
                            HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                            HAT500.FrmMain.ToolStripProgressBar1.Value = 0
                            ' IndataConfig receives the freshly read configuration; WriteConfig
                            ' later compares it against ModConfig.
                            Array.Copy(Define.InData, Define.IndataConfig, Define.IndataConfig.Length)
                            Define.ReadWriteFlag = True
                            ' fr is disabled, hidden, shown and re-enabled while ReadWriteFlag is
                            ' True, so the current page's handlers run with the flag in its read
                            ' state.
                            fr.Enabled = False
                            fr.Visible = False
                            fr.Visible = True
                            fr.Enabled = True
                            ' Later enable changes save the page's edits: under Mono every modal box
                            ' disables the main window and its pages, which would reload them.
                            Define.ReadWriteFlag = False
                            ' InitValue(1) = 1 selects English text; any other value selects
                            ' Chinese.
                            HAT500.FrmMain.ToolStripLabel4.Text = IIf(InitValue(1) = 1, "Config File:", "配置文件：")
                            HAT500.FrmMain.ToolStripLabel4.Visible = True
                            HAT500.FrmMain.ToolStripTextBox4.Text = "BQ3H" '全称为ContrMonitorName
                            HAT500.FrmMain.ToolStripTextBox4.Visible = True
                            MsgBox(Common.Info(ParaSet.info_Text.读取配置完成), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                        Else
                            MsgBox(Common.Info(ParaSet.info_Text.读取数据失败), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                        End If
                        ComCmd.RConfig = False
                    End If
                End If
            Case 6 '写模块配置
                If ComCmd.WConfig Then
                    ' Levels 0 and 3 are prompted; 1, 2, 4 and 5 may write.
                    If OperatePower = 0 Or OperatePower = 3 Then InPW.ShowDialog()
                    If OperatePower = 1 Or OperatePower = 2 Or OperatePower = 4 Or OperatePower = 5 Then
                        HAT500.FrmMain.ToolStripProgressBar1.Value = 0
                        HAT500.FrmMain.ToolStripProgressBar1.Visible = True
                        HAT500.FrmMain.Button1.Text = IIf(InitValue(1) = 1, "Cancel", "取消")
                        HAT500.FrmMain.Button1.Visible = True
                        ' ModConfig is refreshed from the module right before writing, so
                        ' WriteConfig sends only values that differ from what the device holds
                        ' now.
                        If Common.ReadModConfig(True, True) = False Then
                            WorkNum = 0
                            Exit Select
                        Else
                            Array.Copy(Define.InData, ModConfig, ModConfig.Length)  '需要读两次！！！！！！！
                            Define.ReadWriteFlag = False
                            ' Per the note in step 5, toggling fr.Enabled with ReadWriteFlag False
                            ' has the page store its edits before they are written.
                            fr.Enabled = False
                            fr.Enabled = True
                            ' The same unverified write of &H6666 to register 60001 precedes each
                            ' write operation in steps 6, 8 and 10.
                            Common.ReadWriteDataNoVerify(ModAddr, 6, 60001, &H6666, 0)
                            If WriteConfig() Then
                                MsgBox(Info(ParaSet.info_Text.模块配置写入完成), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                            Else
                                MsgBox(Common.Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                                HAT500.FrmMain.Button1.Visible = False
                                HAT500.FrmMain.ToolStripProgressBar1.Value = 0
                                HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                            End If
                        End If
                    Else
                        MsgBox(Common.Info(ParaSet.info_Text.密码错误或无权操作), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                        HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                        HAT500.FrmMain.Button1.Visible = False
                        HAT500.FrmMain.ToolStripProgressBar1.Value = 0
                        HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                    End If
                    ' CancelFlag is restored to 1 after every attempt; WriteConfig treats 0 as a
                    ' cancel request and would otherwise stop the next write at its first index.
                    Define.CancelFlag = 1
                    ComCmd.WConfig = False
                End If
            Case 7 '读模块事件日志
                If ComCmd.ReadEventLog = True Then
                    If Common.ReadEventlog() Then
                        MsgBox(Info(ParaSet.info_Text.读历史记录成功))
                    Else
                        MsgBox(Info(ParaSet.info_Text.读历史记录失败))
                    End If
                    HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                    HAT500.FrmMain.ToolStripProgressBar1.Value = 0
                    ComCmd.ReadEventLog = False
                End If
            Case 8 '清除事件日志
                If ComCmd.ClrEventLog Then
                    ' Only level 0 is prompted here; levels 1 to 5 may clear the log.
                    If OperatePower = 0 Then
                        InPW.ShowDialog()
                    End If
                    If (OperatePower = 1 Or OperatePower = 2 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5) Then
                        Common.ReadWriteDataNoVerify(ModAddr, 6, 60001, &H6666, 0)
                        ' The clear request is sent as function 12 with these arguments; a return
                        ' of 0 means the exchange failed.
                        If Common.ReadWriteData(ModAddr, 12, &HFF, 0, 8) = 0 Then
                            MsgBox(Common.Info(ParaSet.info_Text.清除历史记录失败), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                        Else
                            MsgBox(Info(ParaSet.info_Text.清除历史记录成功), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                            ' The grid is emptied only when the event page is the one shown and it
                            ' has two or more rows.
                            If fr.Equals(HAT500.Frm_Event) Then
                                If HAT500.Frm_Event.DataGridView1.RowCount >= 2 Then
                                    HAT500.Frm_Event.DataGridView1.Rows.Clear()
                                    HAT500.Frm_Event.DataGridView1.Refresh()
                                End If
                            End If
                        End If
                    End If
                    ComCmd.ClrEventLog = False
                End If
            Case 9
                ' ReadJZData is not cleared in this step, so the read repeats on each cycle while
                ' the flag stays set.
                If ComCmd.ReadJZData Then
                    If ContrMonitorName = "XXX" Then Exit Select
                    If ContrMonitorName = "BQ3H" Then
                        ' First model: 20 words into ZJDataTime, then 15 words starting 20 past
                        ' CompanyJZAddr into JZSJData; other models read Adjust_XS.总数 words and
                        ' keep 14. JZSJData is not resized here, so it must already hold at least
                        ' 15 elements.
                        If Common.ReadWriteData(ModAddr, 3, Mod_ComProtocol.HAT560_Adjust_Addr, 20, 0) = 0 Then
                            WorkNum = 0
                        Else
                            ReDim Define.ZJDataTime(19)
                            For k = 0 To 19
                                Define.ZJDataTime(k) = Define.InData(k)
                            Next
                            If Common.ReadWriteData(ModAddr, 3, Mod_ComProtocol.CompanyJZAddr + 20, 15, 0) = 0 Then
                                WorkNum = 0
                            Else
                                For k = 0 To 14
                                    Define.JZSJData(k) = Define.InData(k)
                                Next
                            End If
                        End If
                    Else
                        If Common.ReadWriteData(ModAddr, 3, Addr_Adjust, Adjust_XS.总数, 0) = 0 Then
                            WorkNum = 0
                        Else
                            For k = 0 To 13
                                Define.JZSJData(k) = Define.InData(k)
                            Next
                        End If
                    End If
                End If
            Case 10
                ' WriteJZData packs the station address in its upper 16 bits and the first
                ' register in its lower 16: &H10020 writes to station 1, element k going to
                ' register &H20 + k.
                If ComCmd.WriteJZData Then
                    ' Levels 0 and 2 are prompted; 1, 3, 4 and 5 may write.
                    If OperatePower = 0 Or OperatePower = 2 Then InPW.ShowDialog()
                    If OperatePower = 1 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5 Then
                        Common.ReadWriteDataNoVerify(ModAddr, 6, 60001, &H6666, 0)
                        For k = 0 To Define.JZDataBuf.Length - 1
                            ' Elements equal to &HFFFF are not sent, so those registers keep their
                            ' value.
                            If Not Define.JZDataBuf(k) = &HFFFF Then
                                ' On failure the request is cleared as well, so the jump at the
                                ' top of the routine stops forcing step 10.
                                If Common.ReadWriteData(ComCmd.WriteJZData >> 16, 6, (ComCmd.WriteJZData And &HFFFF) + k, Define.JZDataBuf(k), 0) = 0 Then
                                    WorkNum = 0
                                    ComCmd.WriteJZData = 0
                                    ControlTypeFlag = False
                                    Exit Select
                                End If
                            End If
                        Next
                    End If
                    ' Cleared whether or not permission was granted, so step 10 is not forced
                    ' again.
                    ComCmd.WriteJZData = 0
                    ControlTypeFlag = False
                End If
            Case 11
                If ComCmd.WritePicture Then
                    If OperatePower = 0 Or OperatePower = 2 Then InPW.ShowDialog()
                    If OperatePower = 1 Or OperatePower = 3 Or OperatePower = 4 Or OperatePower = 5 Then
                        HAT500.FrmMain.ToolStripProgressBar1.Visible = True
                        HAT500.FrmMain.ToolStripProgressBar1.Value = 3
                        Dim Data As String
                        ' The picture goes out as function 9 with 0 and then 1, the data with
                        ' function 10, and a closing function 9 with 2; any failure sets WorkNum
                        ' to 0, and step 1 then clears WritePicture.
                        If Common.ReadWriteZiKu(0, 9, AddrPic, 0, "0") = 0 Then
                            WorkNum = 0
                            HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                            MsgBox(Common.Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                            Exit Sub
                        End If
                        HAT500.FrmMain.ToolStripProgressBar1.Value = 5
                        If Common.ReadWriteZiKu(0, 9, AddrPic, 1, "0") = 0 Then
                            WorkNum = 0
                            HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                            MsgBox(Common.Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                            Exit Sub
                        End If
                        HAT500.FrmMain.ToolStripProgressBar1.Value = 15
                        Data = ""
                        ' Each PicData element becomes two hex digits, row by row: 5 gives "05",
                        ' &HAB gives "AB"; a 2 by 3 array yields 12 characters, and that length is
                        ' passed as the count.
                        For k = 0 To Define.PicData.GetLength(0) - 1
                            Dim j As Integer
                            For j = 0 To Define.PicData.GetLength(1) - 1
                                Data = Data & Right("0" & Hex(Define.PicData(k, j)), 2)
                            Next
                        Next
                        If Common.ReadWriteZiKu(0, 10, AddrPic, Len(Data), Data) = 0 Then
                            WorkNum = 0
                            HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                            MsgBox(Common.Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                            Exit Sub
                        Else
                            HAT500.FrmMain.ToolStripProgressBar1.Value = 98
                            If Common.ReadWriteZiKu(0, 9, AddrPic, 2, "0") = 0 Then
                                WorkNum = 0
                                Exit Select
                            Else
                                HAT500.FrmMain.ToolStripProgressBar1.Value = 100
                                HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                            End If
                        End If
                        MsgBox(Common.Info(ParaSet.info_Text.模块配置写入完成), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                    End If
                    ComCmd.WritePicture = False
                End If
            Case Else
                ' Past the last step the cycle wraps to 1, so the next call runs step 2 and the
                ' port is not reopened.
                WorkNum = 1
        End Select
    End Sub

    Sub Works()    '主循环初始化
        Common.ReadInitValue() '读初始值
        ' Baud rate and data bits are fixed; only the stop bits come from the StopBits setting.
        COM.BaudRate = 9600
        COM.DataBits = 8
        COM.StopBits = StopBits
        HAT500.FrmMain.TmrMain.Enabled = True
    End Sub

    '------------------------------------------------------------------------------------------------
    '函数名： ReadConfig
    '功能：   读控制器中配置信息
    '-----------------------------------------------------------------------------------------------
    Function ReadConfig() As Boolean
        ' Returns False without using the port while Com_Hold is set; otherwise one
        ' ReadModConfig(True, False) call fills Define.InData, which the caller copies into
        ' IndataConfig.
        ReadConfig = False
        If Com_Hold Then Exit Function
        ReadWriteFlag = False
        If Common.ReadModConfig(True, False) = False Then  '第一次读
            MsgBox(Common.Info(ParaSet.info_Text.读取数据失败), MsgBoxStyle.Critical)
            Exit Function
        End If
        ReadConfig = True
    End Function

    '------------------------------------------------------------------------------------------------
    '函数名： WriteConfig
    '功能：  写控制器中配置信息
    '-----------------------------------------------------------------------------------------------
    Function WriteConfig() As Boolean

        ' j carries the register address for the current index into the write call.
        Dim k As Integer = 0
        Dim j As UShort = 0
        Dim W_error As Boolean = False
        WriteConfig = False
        If Com_Hold Then Exit Function

        ' Each configuration index is checked, and only values in IndataConfig that differ from
        ' ModConfig are written, so unchanged registers generate no traffic.
        For k = 0 To Define.IndataConfig.LongLength - 1
            ' With CancelFlag 0 the ElseIf branch stops at the next index whether or not its value
            ' differs, returning False and hiding the progress controls.
            If (Not Define.ModConfig(k) = Define.IndataConfig(k)) And (Not CancelFlag = 0) Then
                If ContrMonitorName = "BQ3H" Then
                    ' Indices 0 to 50 map from HAT560_WConfig_Addr1 and 51 to 54 from
                    ' HAT560_WConfig_Addr2; k = 52 writes HAT560_WConfig_Addr2 + 1.
                    If k < 51 Then j = Mod_ComProtocol.HAT560_WConfig_Addr1 + k
                    If (k >= 51) And k < 55 Then j = Mod_ComProtocol.HAT560_WConfig_Addr2 + k - 51
                Else
                    ' Each index range maps to its block base plus the offset from the range
                    ' start: timers from 0, system from PY_System, output from PY_Output, module
                    ' from PY_Module up to Config_Count.
                    If k < Define.PY_System Then
                        j = Addr_Timers + k
                    End If
                    If k >= Define.PY_System And k < Define.PY_Input Then '写系统参数
                        j = Addr_System + k - Define.PY_System
                    End If
                    If k >= Define.PY_Output And k < Define.PY_Module Then '写输出参数
                        j = Addr_Output + k - Define.PY_Output
                    End If
                    If k >= Define.PY_Module And k < Define.Config_Count Then '写模块参数
                        j = Addr_Module + k - Define.PY_Module
                    End If
                End If
                If Not W_error Then
                    If Common.ReadWriteData(ModAddr, 6, j, Define.IndataConfig(k), 0) = 0 Then
                        If MsgBox(Common.Info(ParaSet.info_Text.写入数据失败), MsgBoxStyle.Critical Or MsgBoxStyle.RetryCancel Or MsgBoxStyle.Question) = MsgBoxResult.Retry Then
                            ' Decrementing k before Next retries the same index; choosing Cancel
                            ' leaves the loop before the bar reaches 100, so the function returns
                            ' False.
                            k = k - 1    '若重试写配置信息
                        Else
                            Exit For
                        End If
                    End If
                End If
            ElseIf CancelFlag = 0 Then
                WriteConfig = False
                HAT500.FrmMain.ToolStripProgressBar1.Visible = False
                HAT500.FrmMain.Button1.Visible = False
                Exit Function
            End If
            ' Progress runs from 70 to 100 over the indices: with 56 entries, k = 28 gives 70 +
            ' 840 \ 55 = 85, and the last index gives exactly 100.
            HAT500.FrmMain.ToolStripProgressBar1.Value = 70 + (k * 30 \ (Define.IndataConfig.LongLength - 1))
        Next
        ' Success is judged by the bar, which only a loop that finished the final index sets to
        ' 100.
        If HAT500.FrmMain.ToolStripProgressBar1.Value = 100 Then
            WriteConfig = True
            HAT500.FrmMain.ToolStripProgressBar1.Visible = False
            HAT500.FrmMain.Button1.Visible = False
        End If
    End Function
End Module
