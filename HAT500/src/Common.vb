' Provides the PC side of a Modbus-style link to the controller plus the form, settings and log
' helpers around it. OpenCom chooses serial or USB transport from InitValue(2). ReadWriteData and
' its siblings then build request frames with Calc_CRC, wait on the Tmr_Rxd timeout while pumping
' window messages, and check the reply CRC. Verified words land in InData, where ReadModConfig,
' ReadEventlog and ReadMoudleInfo decode them into globals. CRCH/CRCL, Com_Hold, Com_Err,
' ComData_Err, Tmr_Rxd_Flag and YzCode are shared by every transfer, so only one transfer may run
' at a time. When InitValue(1) is 0 the Chinese text tables are used, otherwise the English ones.
Option Explicit On
Imports NorleNix

Module Common
#Region "定义数据类型"
    ''' <summary>
    ''' debugPrint writes ordinary messages only when both debugFlag and debugLogFile are True.
    ''' Exception messages go to Error.txt only while debugException is True.
    ''' </summary>
    Public debugFlag As Boolean = True
    Public debugLogFile As Boolean = True
    Public debugException As Boolean = True

    ''' <summary>
    ''' Makes the configured transport ready and reports whether it can be used. The debug text only
    ''' tags the log line, which goes to NorleNix.Common.debugPrint rather than this module's
    ''' debugPrint. USB_Com and Com_Err set here are read by every transfer routine that follows.
    ''' </summary>
    Public Function OpenCom(Optional ByVal debug As String = "") As Boolean
        NorleNix.Common.debugPrint("OpenCom() " & debug & "@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@", False)

        ' Any failure while closing or opening the port, such as a missing or busy port, jumps to
        ' Handler.
        On Error GoTo Handler '错误处理程序

        ' With the setting "USB", an open serial port is closed and transfers switch to
        ' WriteReport/ReadReport.
        If InitValue(2) = "USB" Then
            If COM.IsOpen Then COM.Close()

            USB_Com = True
        Else
            USB_Com = False

            If COM.IsOpen Then '判断当前串口是否打开
                If COM.PortName <> InitValue(2) Then '如果当前串口端口号不是txt中记录的端口号
                    COM.Close() '关闭串口
                Else '如果已经打开，什么也不做
                    Com_Err = False
                    Return True
                End If
            Else '如果当前串口未打开
                ' A port that already failed under the same name is not retried, so repeated calls
                ' return False without another message box. Changing InitValue(2) to a different
                ' name lets the open be tried again.
                If Com_Err And COM.PortName = InitValue(2) Then '端口错误
                    Return False
                End If
            End If
            ' PortName can only be changed while the port is closed, which is why a port open
            ' under another name is closed just above.
            COM.PortName = InitValue(2)
            COM.Open()
        End If

        Com_Err = False
        Return True

Handler:        '出错处理程序
        ' Com_Err set here makes ReadWriteData and ReadWriteZiKu abort before sending anything
        ' until a later OpenCom succeeds.
        COM.Close()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation) '打印出错代码。
        Com_Err = True
        Return False
    End Function

    ''' <summary>
    ''' Reinterprets a 16-bit register value as two's-complement signed. For example, 65535 becomes
    ''' -1, 32768 becomes -32768, and 32767 is unchanged.
    ''' </summary>
    Public Function Cint16(ByVal Data As UInt16) As Int16
        If Data >= 32768 Then
            Cint16 = Data - 65536
        Else
            Cint16 = Data
        End If
    End Function

    ''' <summary>
    ''' Inverse of Cint16. For example, -1 becomes 65535 and -32768 becomes 32768.
    ''' </summary>
    Public Function Cuint16(ByVal Data As Int16) As UInt16
        If Data < 0 Then
            Cuint16 = 65536 + Data
        Else
            Cuint16 = Data
        End If
    End Function
#End Region

#Region "功能函数"

#Region "读取模块配置 读取运行信息 同步读写定值设置"
    ''' <summary>
    ''' Reads the controller configuration into InData with function 3, first making sure the port
    ''' is open. BQ3H devices use two blocks; every other device uses four blocks (timers, system,
    ''' output, module). ReadWriteData places each block at its own offset in InData when a
    ''' configuration command flag is set. NowWrite keeps the progress bar in the 10–30 range
    ''' instead of 80–90.
    ''' </summary>
    Public Function ReadModConfig(Optional ByVal showBar As Boolean = True, Optional ByVal NowWrite As Boolean = False) As Boolean
        ReadModConfig = False

        If OpenCom() = False Then '如果串口打开失败直接返回
            Exit Function
        End If

        If ContrMonitorName = "BQ3H" Then
            If showBar = True Then
                If NowWrite = True Then
                    FrmMain.ToolStripProgressBar1.Value = 10
                Else
                    FrmMain.ToolStripProgressBar1.Value = 80
                End If
            End If

            ' If this first BQ3H block fails, ReadModConfig keeps its initial False.
            If ReadWriteData(ModAddr, 3, HAT560_RConfig_InitAddr, HAT560_Config1.总数, 0) Then
                If showBar = True Then
                    If NowWrite = True Then
                        FrmMain.ToolStripProgressBar1.Value = 20
                    Else
                        FrmMain.ToolStripProgressBar1.Value = 90
                    End If
                End If

                If ReadWriteData(ModAddr, 3, HAT560_RConfig_InitAddr + HAT560_WConfig_Addr2, HAT560_Config2.总数, 0) Then
                    If showBar = True Then
                        If NowWrite = True Then
                            FrmMain.ToolStripProgressBar1.Value = 30
                        Else
                            FrmMain.ToolStripProgressBar1.Value = 90
                        End If
                    End If
                End If

                ' In the BQ3H branch only the first block's result decides the return value. The
                ' second block's result only moves the progress bar.
                Return True
            End If
        Else
            If showBar = True Then
                FrmMain.ToolStripProgressBar1.Value = 20
            End If

            ' The blocks are read in this order. Any failure returns False at once, leaving later
            ' blocks unread and InData partly updated.
            If ReadWriteData(ModAddr, 3, Addr_Timers, Config_Timers.总数, 0) Then '读取定时器信息
                If showBar = True Then
                    FrmMain.ToolStripProgressBar1.Value = 40
                End If
            Else
                Return False
            End If

            If ReadWriteData(ModAddr, 3, Addr_System, Config_System.总数, 0) Then '读取系统设置信息
                If showBar = True Then
                    FrmMain.ToolStripProgressBar1.Value = 70
                End If
            Else
                Return False
            End If

            If ReadWriteData(ModAddr, 3, Addr_Output, Config_Output.总数, 0) Then '读取输出设置
                If showBar = True Then
                    FrmMain.ToolStripProgressBar1.Value = 85
                End If
            Else
                Return False
            End If

            If ReadWriteData(ModAddr, 3, Addr_Module, Config_Module.总数, 0) Then ':读取模块设置信息 
                If showBar = True Then
                    FrmMain.ToolStripProgressBar1.Value = 95
                End If
            Else
                Return False
            End If

            Return True
        End If
    End Function
#End Region

    ''' <summary>
    ''' Sends one request frame built the same way as in ReadWriteData, then waits for the reply.
    ''' The reply is read into a local buffer and dropped: no CRC check, no copy to InData and no
    ''' retries. Function 3 lengths are capped at one chunk, and no further chunks are sent.
    ''' </summary>
    Public Function ReadWriteDataNoVerify(ByVal Addr As Byte, _
                                          ByVal FunNum As Byte, _
                                          ByVal StartAddr As UInt16, _
                                          ByVal DataLeng As UInt16, _
                                          Optional ByVal ByteNum As UInt16 = 0 _
                                          ) As Boolean
        Dim DataBuf() As Byte
        Dim DataCount As UInt16 = 0
        Dim CurDataLeng As UInt16
        Dim BufHead As UInt16 = 0 '接收缓冲区起始字节
        Dim StartByteCout As Byte = 3
        Dim TotalChars As UInt16
        Dim Finished As Boolean

        On Error GoTo Err_Exit
        ' Com_Hold marks a transfer in progress and is cleared on the normal exit and in Err_Exit.
        Com_Hold = True

        ' Over USB the address byte is replaced by the rolling counter YzCode. It runs 1 to 255,
        ' since 255 wraps to 0 and is incremented before use, so 0 is never sent. A USB chunk is
        ' limited to 93 registers.
        If USB_Com Then
            TotalChars = 93
            If YzCode = 255 Then YzCode = 0
            YzCode += 1
            Addr = YzCode
        Else
            TotalChars = 120
        End If

        ' Only function 3 requests are capped at TotalChars registers.
        If DataLeng > TotalChars And FunNum = 3 Then
            CurDataLeng = TotalChars
        Else
            CurDataLeng = DataLeng
        End If

        Finished = False
        If Com_Err Then GoTo Err_Exit
        ' The expected reply length is derived from the function code. For 3, 4 and 11 it is
        ' address, function, byte count, two bytes per register and two CRC bytes: 10 registers
        ' give 25 bytes, BufHead 20 data bytes starting at index 3. Function 1 packs eight coils
        ' per byte: 10 coils give 2 bytes, so 7. Functions 5 and 6 expect an 8-byte echo. Any
        ' other code with ByteNum 0 leaves ByteNum at 0, meaning no reply is awaited.
        If ByteNum = 0 Then
            If FunNum = 3 Or FunNum = 11 Or FunNum = 4 Then
                ByteNum = CurDataLeng * 2 + 5
                BufHead = ByteNum - 5
                StartByteCout = 3
            ElseIf FunNum = 1 Then
                ByteNum = IIf(CurDataLeng Mod 8 = 0, CurDataLeng \ 8, CurDataLeng \ 8 + 1) + 5
                BufHead = ByteNum - 5
                StartByteCout = 3
            ElseIf FunNum = 5 Then
                ByteNum = 8
                BufHead = ByteNum - 6
                StartByteCout = 4
            ElseIf FunNum = 6 Then
                ByteNum = 8
                BufHead = ByteNum - 6
                StartByteCout = 3
            End If
        Else
            ' A caller-given ByteNum is taken as the whole reply length, with ByteNum - 5 data
            ' bytes starting at index 3. ReadEventlog, for example, passes 7 or 41 with function
            ' 12.
            If FunNum = 12 Then
                BufHead = ByteNum - 5
                StartByteCout = 3
            Else
                BufHead = ByteNum - 5
                StartByteCout = 3
            End If
        End If

        ReDim DataBuf(7)

        ' Request layout: address, function, start register high then low, count high then low,
        ' then CRC low then high. For example, start &H0100 with 10 registers gives the bytes xx
        ' 03 01 00 00 0A before the CRC.
        DataBuf(0) = Addr
        DataBuf(1) = FunNum
        DataBuf(2) = (StartAddr + DataCount) >> 8
        DataBuf(3) = (StartAddr + DataCount) And &HFF
        DataBuf(4) = CurDataLeng >> 8
        DataBuf(5) = CurDataLeng And &HFF
        ' Both CRC bytes must be reset to &HFF before the first Calc_CRC of a frame, or the
        ' previous frame's CRC leaks into this one.
        CRCH = &HFF : CRCL = &HFF
        Calc_CRC(DataBuf(0))
        Calc_CRC(DataBuf(1))
        Calc_CRC(DataBuf(2))
        Calc_CRC(DataBuf(3))
        Calc_CRC(DataBuf(4))
        Calc_CRC(DataBuf(5))
        DataBuf(6) = CRCL
        DataBuf(7) = CRCH

        debugPrint(Format(Now(), "yyyy-MM-dd HH:mm:ss.fff") & "ReadWriteData" & IIf(USB_Com, "USB", "COM") & "发送数据" & vbTab & ByteArray2HexString(DataBuf))

        If USB_Com Then
            If WriteReport(DataBuf) = 0 Then GoTo Err_Exit
        Else
            COM.WriteTimeout = 1000
            COM.ReadTimeout = 1000

            ' Both buffers are cleared before writing so a late reply to an earlier request is not
            ' taken as this one's.
            COM.DiscardOutBuffer()
            COM.DiscardInBuffer()

            COM.Write(DataBuf, 0, 8)
        End If

        ' No reply length means the request is sent without waiting, and Finished is still False
        ' here.
        If ByteNum = 0 Then
            Return Finished
        End If

        ReDim DataBuf(ByteNum - 1)

        ' Tmr_Rxd bounds the wait to 1000 ms. Its Tick arrives through the window message loop, so
        ' the Application.DoEvents calls below are what let Tmr_Rxd_Flag ever become True.
        Tmr_Rxd_Flag = False
        Tmr_Rxd.Interval = 1000
        Tmr_Rxd.Enabled = True

        If USB_Com Then
            Do While Not Tmr_Rxd_Flag
                If ReadReport(DataBuf) Then
                    Exit Do
                End If
                Application.DoEvents()
            Loop
            Tmr_Rxd.Enabled = False
        Else
            ' Waits until exactly ByteNum bytes are buffered. If the timer ends the wait first,
            ' Read takes what is there; when nothing arrived, Read raises after ReadTimeout and
            ' the error handler returns False.
            Do While (COM.BytesToRead <> ByteNum And Not Tmr_Rxd_Flag)
                Application.DoEvents()
            Loop

            Tmr_Rxd.Enabled = False
            COM.Read(DataBuf, 0, ByteNum)
            COM.DiscardInBuffer()
        End If

        Com_Hold = False
        Return True

' On any raised error Finished is still False, so ComData_Err is set and False is returned.
Err_Exit:
        If Not Finished Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If

        Com_Hold = False
        Return Finished
    End Function
    ''' <summary>
    ''' Sends a Modbus request and stores the reply's 16-bit words in InData. Function 3 requests
    ''' are split into chunks of 120 registers on serial or 93 over USB. Each chunk is resent while
    ''' the reply CRC does not match, up to three tries. Returns True only when every chunk's reply
    ''' passed its CRC, and ComData_Err is set to the opposite.
    ''' </summary>
    Public Function ReadWriteData(ByVal Addr As Byte, _
                              ByVal FunNum As Byte, _
                              ByVal StartAddr As UInt16, _
                              ByVal DataLeng As UInt16, _
                              Optional ByVal ByteNum As UInt16 = 0 _
                            ) As Boolean
        ' Logs the serial baud rate through NorleNix.Common.debugPrint before each call, even over
        ' USB.
        NorleNix.Common.debugPrint("#############880 波特率" & COM.BaudRate, False)
        Dim DataBuf() As Byte
        Dim DataCount As UInt16
        Dim ByteCout As Byte
        Dim StartByteCout As Byte
        Dim BufHead As UInt16 = 0 '接收缓冲区起始字节
        Dim InDataHead As UInt16 = 0 '当前数据在InData中的偏移

        Dim ReadDataLeng, CurDataLeng As UInt16
        Dim Finished As Boolean
        Dim TotalChars As UInt16
        Dim t As String
        t = Format(Now(), "yyyy-MM-dd HH:mm:ss.fff") & "ReadWriteData功能码" & FunNum & "停止位" & CInt(COM.StopBits)
        t = t & "起始地址" & vbTab & StartAddr & "长度" & DataLeng
        NorleNix.Common.debugPrint(t, False)
        ' DataCount counts registers already handled. It offsets both the next request's start
        ' register and the InData position of the next chunk.
        DataCount = 0
        BufHead = 0
        ' ByteCout holds the tries left for the current chunk.
        ByteCout = 3
        StartByteCout = 3
        On Error GoTo Err_Exit
        Com_Hold = True
        ' One pass per chunk. For example, 250 registers over serial become requests for 120 at
        ' StartAddr, 120 at StartAddr+120 and 10 at StartAddr+240.
        While True
            If USB_Com Then
                TotalChars = 93
                If YzCode = 255 Then YzCode = 0
                YzCode += 1
                ' YzCode advances once per chunk, so retries of a chunk reuse the same value.
                Addr = YzCode
            Else
                TotalChars = 120
            End If
            If DataLeng > TotalChars And FunNum = 3 Then
                CurDataLeng = TotalChars
            Else
                CurDataLeng = DataLeng
            End If
            ' Resends the same chunk until its reply CRC matches or the tries run out.
            Do
                Finished = False
                If Com_Err Then
                    GoTo Err_Exit
                End If
                ' Reply length follows the same rules as in ReadWriteDataNoVerify. It is computed
                ' only on the first try of a chunk because ByteNum is then nonzero. Here BufHead
                ' and StartByteCout also steer the copy into InData.
                If ByteNum = 0 Then
                    If FunNum = 3 Or FunNum = 11 Or FunNum = 4 Then
                        ByteNum = CurDataLeng * 2 + 5
                        BufHead = ByteNum - 5
                        StartByteCout = 3
                    ElseIf FunNum = 1 Then
                        ByteNum = IIf(CurDataLeng Mod 8 = 0, CurDataLeng \ 8, CurDataLeng \ 8 + 1) + 5
                        BufHead = ByteNum - 5
                        StartByteCout = 3
                    ElseIf FunNum = 5 Then
                        ByteNum = 8
                        BufHead = ByteNum - 6
                        StartByteCout = 4
                    ElseIf FunNum = 6 Then
                        ByteNum = 8
                        BufHead = ByteNum - 6
                        StartByteCout = 3
                    End If
                Else
                    If FunNum = 12 Then
                        BufHead = ByteNum - 5
                        StartByteCout = 3
                    Else
                        BufHead = ByteNum - 5
                        StartByteCout = 3
                    End If

                End If
                ReDim DataBuf(7)
                DataBuf(0) = Addr
                DataBuf(1) = FunNum
                DataBuf(2) = (StartAddr + DataCount) >> 8
                DataBuf(3) = (StartAddr + DataCount) And &HFF
                DataBuf(4) = (CurDataLeng) >> 8
                DataBuf(5) = (CurDataLeng) And &HFF
                CRCH = &HFF : CRCL = &HFF
                Calc_CRC(DataBuf(0))
                Calc_CRC(DataBuf(1))
                Calc_CRC(DataBuf(2))
                Calc_CRC(DataBuf(3))
                Calc_CRC(DataBuf(4))
                Calc_CRC(DataBuf(5))
                DataBuf(6) = CRCL
                DataBuf(7) = CRCH

                debugPrint(Format(Now(), "yyyy-MM-dd HH:mm:ss.fff") & "ReadWriteData" & IIf(USB_Com, "USB", "COM") & "发送数据" & vbTab & ByteArray2HexString(DataBuf))
                If USB_Com Then
                    If WriteReport(DataBuf) = 0 Then GoTo Err_Exit
                Else
                    COM.WriteTimeout = 1000

                    COM.ReadTimeout = 1000

                    COM.DiscardOutBuffer()
                    COM.DiscardInBuffer()
                    COM.Write(DataBuf, 0, 8)

                End If
                ' For a function code with no known reply length, the request is sent and False is
                ' returned without waiting. ComData_Err is left untouched on this path.
                If ByteNum = 0 Then
                    Return Finished
                End If
                ' The receive buffer is sized to exactly the expected reply so the serial wait can
                ' compare BytesToRead with ByteNum.
                ReDim DataBuf(ByteNum - 1)
                Tmr_Rxd_Flag = False
                Tmr_Rxd.Interval = 1000
                Tmr_Rxd.Enabled = True
                If USB_Com Then
                    Do While Not Tmr_Rxd_Flag
                        If ReadReport(DataBuf) Then
                            Exit Do
                        End If
                        Application.DoEvents()
                    Loop
                    Tmr_Rxd.Enabled = False
                Else
                    Do While (COM.BytesToRead <> ByteNum And Not Tmr_Rxd_Flag)
                        Application.DoEvents()
                    Loop
                    Tmr_Rxd.Enabled = False
                    COM.Read(DataBuf, 0, ByteNum)
                    COM.DiscardInBuffer()
                End If
                debugPrint(Format(Now(), "yyyy-MM-dd HH:mm:ss.fff") & "ReadWriteData收到数据" & vbTab & ByteArray2HexString(DataBuf))
                ' CRC is computed over every byte but the last two, which the check below compares
                ' with CRCL and CRCH.
                CRCH = &HFF : CRCL = &HFF
                For ReadDataLeng = 0 To ByteNum - 3 '算CRC
                    Calc_CRC(DataBuf(ReadDataLeng))
                    Application.DoEvents()
                Next
                ' Makes InData at least 55 words (indices 0 to 54), keeping what it holds. 55 is the
                ' 51 + 4 words of the two BQ3H configuration reads, and the copy below grows InData
                ' when a read needs more.
                If InData Is Nothing OrElse InData.Length < 55 Then ReDim Preserve InData(54)

                ' With a configuration command active, each block's StartAddr chooses its base in
                ' InData, so the separate reads of ReadModConfig fill one array side by side.
                ' Config2 is placed right after Config1's words. A StartAddr not listed keeps the
                ' previous InDataHead, which starts at 0; other commands always write from index
                ' 0.
                If ComCmd.RConfig Or ComCmd.RModeConfig Or ComCmd.WConfig Then
                    Select Case StartAddr
                        Case HAT560_RConfig_InitAddr
                            InDataHead = 0
                        Case (HAT560_RConfig_InitAddr + HAT560_WConfig_Addr2)
                            InDataHead = 0 + HAT560_Config1.总数
                        Case Addr_Timers
                            InDataHead = PY_Timers
                        Case Addr_System
                            InDataHead = PY_System
                        Case Addr_Output
                            InDataHead = PY_Output
                        Case Addr_Module
                            InDataHead = PY_Module
                    End Select
                Else
                    InDataHead = 0
                End If

                ' Return_FunNum packs the reply's function byte (high) with its third byte (low)
                ' for callers to inspect.
                Return_FunNum = (CUInt(DataBuf(1)) << 8) + DataBuf(2)
                If DataBuf(ByteNum - 2) = CRCL And DataBuf(ByteNum - 1) = CRCH Then
                    ' Each pair of data bytes becomes one big-endian word: bytes 12 34 give
                    ' &H1234. The word goes to InDataHead + pair number + DataCount, so on serial
                    ' the first word of the second chunk lands at InDataHead + 120.
                    For ReadDataLeng = 0 To BufHead - 1 Step 2
                        If InDataHead + ReadDataLeng \ 2 + DataCount > InData.GetLength(0) - 1 Then
                            ReDim Preserve InData(InDataHead + ReadDataLeng \ 2 + DataCount)
                        End If
                        InData(InDataHead + ReadDataLeng \ 2 + DataCount) = DataBuf(ReadDataLeng + StartByteCout)
                        InData(InDataHead + ReadDataLeng \ 2 + DataCount) = (CUInt(InData(InDataHead + ReadDataLeng \ 2 + DataCount)) << 8) + DataBuf(ReadDataLeng + 1 + StartByteCout)
                    Next
                    Finished = True
                End If
                ' A CRC mismatch uses one try, and the loop ends when ByteCout reaches 0.
                If Finished Then Exit Do
                ByteCout -= 1
            Loop While ByteCout > 0
            ' A chunk that failed all its tries fails the whole read.
            If Not Finished Then GoTo Err_Exit
            ' Stops after the last chunk; functions 1, 5 and 6 are never split.
            If DataLeng <= TotalChars Or FunNum = 1 Or FunNum = 5 Or FunNum = 6 Then Exit While
            ' Advances to the next chunk's registers and shrinks the remainder; for example, 250
            ' becomes 130 and then 10.
            DataCount = DataCount + TotalChars
            DataLeng = DataLeng - TotalChars
            ' ByteNum is cleared so the next chunk's reply length is recomputed from its own
            ' CurDataLeng, and the next chunk gets its own three tries.
            ByteNum = 0
            ByteCout = 3
        End While

Err_Exit:
        If Not Finished Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If

        Com_Hold = False
        Return Finished
    End Function

    ''' <summary>
    ''' A single receive-timeout timer shared by ReadWriteData, ReadWriteDataNoVerify and
    ''' ReadWriteZiKu. Each of them re-arms it for 1000 ms before waiting.
    ''' </summary>
    Public WithEvents Tmr_Rxd As New Timer

    ''' <summary>
    ''' Fires once per wait: it raises the flag the wait loops poll and stops itself so the flag is
    ''' not set again before the next arm.
    ''' </summary>
    Public Sub Tmr_Rxd_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr_Rxd.Tick
        Tmr_Rxd_Flag = True
        Tmr_Rxd.Enabled = False
    End Sub
    '=========================================================================
    '   标准Modbus CRC 校验格式
    '     P=1000 0000 0000 0101 
    '=========================================================================
    Public Sub Calc_CRC(ByVal Va As Byte)
        Dim m As Integer

        CRCL = CRCL Xor Va
        For m = 0 To 7
            If (CRCL And &H1) = 1 Then
                ShiftR(CRCH, CRCL)
                CRCH = CRCH Xor &HA0
                CRCL = CRCL Xor &H1
            Else
                ShiftR(CRCH, CRCL)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shifts the 16-bit value VH:VL right by one bit, carrying VH's low bit into VL's top bit. For
    ''' example, VH &amp;H01, VL &amp;H00 become VH &amp;H00, VL &amp;H80.
    ''' </summary>
    Public Sub ShiftR(ByRef VH As Byte, ByRef VL As Byte)
        VL = VL \ 2
        If (VH And &H1) = 1 Then VL = VL Or &H80
        VH = VH \ 2
    End Sub
#End Region

    ''' <summary>
    ''' Sets or clears bit b of a, using only b's low four bits. For example, a = &amp;H0005 with b
    ''' = 1 set gives &amp;H0007; b = 0 cleared gives &amp;H0004; b = 17 acts as bit 1.
    ''' </summary>
    Public Function BitSet(ByVal Checked As Boolean, ByVal a As UInt16, ByVal b As UInt16) As UInt16
        Return IIf(Checked, a Or (1 << (b And 15)), a And &HFFFF And (Not (1 << (b And 15))))
    End Function

    ''' <summary>
    ''' Tests bit d1 (low four bits) of the BitData word at index D.
    ''' </summary>
    Public Function BitDataN(ByVal D As UInt16, ByVal d1 As UInt16) As Boolean
        Return IIf(((BitData(D) >> (d1 And 15)) And 1) = 1, True, False)
    End Function

    ''' <summary>
    ''' Formats Sec × multiple as days, hours, minutes and seconds, leaving out zero parts after the
    ''' leading unit. For example: 45 gives "45s", 120 gives "2m ", 3725 gives "1h 2m 5s", 3605
    ''' gives "1h 5s", 90061 gives "1d 1h 1m 1s", and Sec 15 with multiple 0.1 gives "1.5s".
    ''' Fractions stay on the seconds part, so 90.5 gives "1m 30.5s".
    ''' </summary>
    Public Function DisTime(ByVal Sec As UInt32, Optional ByVal multiple As Decimal = 1) As String
        Dim totalSec As Decimal = multiple * Sec
        If totalSec < 60 Then Return totalSec & "s"
        If totalSec < 3600 Then If totalSec Mod 60 = 0 Then Return Int(totalSec) \ 60 & "m " Else Return Int(totalSec) \ 60 & "m " & totalSec Mod 60 & "s"

        If totalSec < 86400 Then
            If Int(totalSec Mod 3600) \ 60 = 0 Then
                If (totalSec Mod 3600) Mod 60 = 0 Then Return Int(totalSec) \ 3600 & "h " Else Return Int(totalSec) \ 3600 & "h " & (totalSec Mod 3600) Mod 60 & "s"
            Else
                If (totalSec Mod 3600) Mod 60 = 0 Then Return Int(totalSec) \ 3600 & "h " & Int(totalSec Mod 3600) \ 60 & "m " Else Return Int(totalSec) \ 3600 & "h " & Int(totalSec Mod 3600) \ 60 & "m " & (totalSec Mod 3600) Mod 60 & "s"
            End If
        End If

        Return Int(totalSec) \ 86400 & "d " & IIf(Int(totalSec Mod 86400) \ 3600 = 0, "", Int(totalSec Mod 86400) \ 3600 & "h ") & IIf(Int((totalSec Mod 86400) Mod 3600) \ 60 = 0, "", Int((totalSec Mod 86400) Mod 3600) \ 60 & "m ") & IIf(((totalSec Mod 86400) Mod 3600) Mod 60 = 0, "", ((totalSec Mod 86400) Mod 3600) Mod 60 & "s")
    End Function

#Region "窗体操作"
    ''' <summary>
    ''' Applies the language to the form and then to each of its MDI child forms. Any exception is
    ''' passed on to the caller.
    ''' </summary>
    Public Sub changeLanguage(ByVal languageName As String, ByVal frm As Form)
        Try
            LanguageHelper.SetLanguage(languageName, frm)
            Dim childForm As Form
            For Each childForm In frm.MdiChildren
                LanguageHelper.SetLanguage(languageName, childForm)
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

#Region "状态指示"
 
    ''' <summary>
    ''' Copies stored settings into InitValue: slot 0 module name, 1 language, 2 port name or "USB",
    ''' and 3–5 the values also placed in OperatePW. Language falls back to "0" when the setting is
    ''' unset. An exception stops the copy silently, leaving later slots as they were.
    ''' </summary>
    Public Sub ReadInitValue()
        Try
            InitValue(0) = My.Settings.ModName
            InitValue(1) = My.Settings.Languange
            Language = IIf(My.Settings.Languange Is Nothing, "0", My.Settings.Languange)
            InitValue(2) = My.Settings.COM
            InitValue(3) = My.Settings.Technician1
            InitValue(4) = My.Settings.Technician2
            InitValue(5) = My.Settings.Engineer
            StopBits = My.Settings.StopBits
            OperatePW(0, 0) = InitValue(3)
            OperatePW(0, 1) = InitValue(4)
            OperatePW(1, 0) = InitValue(5)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reverse of ReadInitValue. OperatePW is copied back into slots 3–5 first, so edits made
    ''' through OperatePW are what get saved.
    ''' </summary>
    Public Sub SaveConfig()
        InitValue(3) = OperatePW(0, 0)
        InitValue(4) = OperatePW(0, 1)
        InitValue(5) = OperatePW(1, 0)
        My.Settings.ModName = InitValue(0)
        My.Settings.Languange = InitValue(1)
        My.Settings.COM = InitValue(2)
        My.Settings.Technician1 = InitValue(3)
        My.Settings.Technician2 = InitValue(4)
        My.Settings.Engineer = InitValue(5)
        My.Settings.StopBits = StopBits

        My.Settings.Save()
    End Sub
#End Region

#Region "写画面"

    ''' <summary>
    ''' Returns the Input_C text for the given index.
    ''' </summary>
    Public Function DInItemStr(ByVal data As UInt16) As String
        Try
            Return Input_C(data)
        Catch ex As Exception
            Return Input_C(data)
        End Try
    End Function

    Public Function OutItemStr(ByVal data As UInt16) As String
        Return Output_C(data)
    End Function
#End Region

    ''' <summary>
    ''' Tests bit D mod 16 of Data. For example, Data &amp;H0010 with D = 4 is True, and D = 20 is
    ''' the same bit.
    ''' </summary>
    Public Function BitState(ByVal Data As UInt16, ByVal D As UInt16) As Boolean
        Return IIf(((Data >> (D Mod 16)) And 1) = 1, True, False)
    End Function

    ''' <summary>
    ''' Shows the lit LED image when the selected BitData bit is set. Otherwise it either shows the
    ''' unlit image or hides the box. The IsShow path does not make a hidden box visible again.
    ''' </summary>
    Public Sub SetLed(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox, Optional ByVal IsShow As Boolean = False)
        If BitState(BitData(N), N1) Then
            Pic.Visible = True
            Pic.Image = My.Resources.LED亮
        Else
            If IsShow Then
                Pic.Image = My.Resources.Green_Ulight
            Else
                Pic.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as SetLed but reads the bit from RealTimeData.
    ''' </summary>
    Public Sub SetLed520(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox, Optional ByVal IsShow As Boolean = False)
        If BitState(RealTimeData(N), N1) Then
            Pic.Visible = True
            Pic.Image = My.Resources.LED亮
        Else
            If IsShow Then
                Pic.Image = My.Resources.Green_Ulight
            Else
                Pic.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the closed or open switch image from a RealTimeData bit; visibility is left unchanged.
    ''' </summary>
    Public Sub SetInput530(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox)
        If BitState(RealTimeData(N), N1) Then
            Pic.Image = My.Resources.开关_合
        Else
            Pic.Image = My.Resources.开关_断
        End If
    End Sub

    ''' <summary>
    ''' Same as SetInput530 but reads the bit from BitData.
    ''' </summary>
    Public Sub SetInput(ByVal N As UInt16, ByVal N1 As UInt16, ByRef Pic As PictureBox)
        If BitState(BitData(N), N1) Then
            Pic.Image = My.Resources.开关_合

        Else
            Pic.Image = My.Resources.开关_断
        End If
    End Sub

    ''' <summary>
    ''' Picks the text from info_Text_C when the language setting is 0, otherwise from info_Text_E.
    ''' </summary>
    Public Function Info(ByVal inftxt As ParaSet.info_Text) As String
        If InitValue(1) = 0 Then
            Return info_Text_C(inftxt)
        Else
            Return info_Text_E(inftxt)
        End If
    End Function
    ''' <summary>
    ''' Reads the event log into EventLog and hands it to Frm_Event.ReadLog. A first function-12
    ''' request with a 7-byte reply yields one word: high byte is the record count, low byte is Ptr.
    ''' Records are then read newest first, from Ptr down to 1. Only when Count is 50 or more does
    ''' reading continue from Count down to Ptr + 1. Each record is a 41-byte reply, so (41 - 5) / 2
    ''' = 18 words land in InData(0..17) for ReadEvent.
    ''' </summary>
    Public Function ReadEventlog() As Boolean
        If ReadWriteData(ModAddr, 12, 0, 0, 7) = False Then
            Return False
        End If

        Dim i As Integer
        Dim Count As Byte
        Dim Logcount As Byte
        Dim Ptr As Byte
        Count = InData(0) >> 8
        Ptr = InData(0) And &HFF
        ' An empty log leaves a 1×1 EventLog, re-enables the button and returns True without
        ' touching the progress bar or Frm_Event.ReadLog.
        If Count = 0 Then
            ReDim EventLog(0, 0)
            Frm_Event.Button1.Enabled = True

            Return True
        End If
        FrmMain.ToolStripProgressBar1.Visible = True

        FrmMain.ToolStripProgressBar1.Value = 10
        ReDim EventLog(Count - 1, 8)
        Logcount = 0
        If Count < 50 Then
            For i = Ptr To 1 Step -1

                ' The record index is sent as the start address with a count of 1. A failed record
                ' returns False, leaving EventLog partly filled and ReadLog not called.
                If ReadWriteData(ModAddr, 12, i - 1, 1, 41) = False Then
                    Return False
                End If

                ReadEvent(Logcount)

                Logcount += 1
                FrmMain.ToolStripProgressBar1.Value = 10 + 90 \ Count * Logcount
            Next i
        Else
            For i = Ptr To 1 Step -1

                If ReadWriteData(ModAddr, 12, i - 1, 1, 41) = False Then

                    Return False
                End If
                ReadEvent(Logcount)

                Logcount += 1
                FrmMain.ToolStripProgressBar1.Value = 10 + 90 \ Count * Logcount
            Next i
            ' Runs only when Count is 50 or more, reading the older records above Ptr after the
            ' newer ones.
            For i = Count To Ptr + 1 Step -1
                If ReadWriteData(ModAddr, 12, i - 1, 1, 41) = False Then

                    Return False
                End If
                ReadEvent(Logcount)

                Logcount += 1
                FrmMain.ToolStripProgressBar1.Value = 10 + 90 \ Count * Logcount
            Next i
        End If
        FrmMain.ToolStripProgressBar1.Value = 100
        Frm_Event.ReadLog()

        Return True
    End Function
    ''' <summary>
    ''' Turns the 18 words in InData into EventLog row Num. Each date and time byte is shown as two
    ''' hex digits, so a byte &amp;H12 prints "12", and the year gets a "20" prefix. Words 3–5 and
    ''' 6–8 are raw values, words 12 and 13 are divided by 10 to one decimal, word 16 is the event
    ''' code, and word 17 holds the U1 code in its low byte and the U2 code in its high byte.
    ''' </summary>
    Private Sub ReadEvent(ByVal Num As Integer)

        EventLog(Num, 0) = "20" & Hex(InData(0) >> 8).PadLeft(2, "0") & "/" & Hex(InData(0) And &HFF).PadLeft(2, "0") & "/" & Hex(InData(1) >> 8).PadLeft(2, "0") & vbCrLf & Hex(InData(1) And &HFF).PadLeft(2, "0") & ":" & Hex(InData(2) >> 8).PadLeft(2, "0") & ":" & Hex(InData(2) And &HFF).PadLeft(2, "0")
        EventLog(Num, 1) = "UA1=" & InData(3) & vbCrLf & "UB1=" & InData(4) & vbCrLf & "UC1=" & InData(5)
        EventLog(Num, 2) = "UA2=" & InData(6) & vbCrLf & "UB2=" & InData(7) & vbCrLf & "UC2=" & InData(8)
        EventLog(Num, 3) = Format(InData(12) / 10, "0.0")
        EventLog(Num, 4) = Format(InData(13) / 10, "0.0")
        EventLog(Num, 5) = Event_Type(InData(16))
        EventLog(Num, 6) = Event_U1_Type(InData(17) And &HFF)
        EventLog(Num, 7) = Event_U2_Type((InData(17) >> 8))


    End Sub


    ''' <summary>
    ''' Maps an event code to text. The version string, with any V removed and multiplied by 10
    ''' ("V2.9" gives 29), chooses the table; an unparsable version counts as 0. From 29 on, A Power
    ''' Open and B Power Open are added as codes 2 and 3, so older codes 2–8 become 4–10. Unknown
    ''' codes give " ".
    ''' </summary>
    Public Function Event_Type(ByVal TypeNum As Byte) As String
        Dim Version As Int16
        Try
            Version = Val(ContrMonitorSofVersion.Replace("V", "").Replace("v", "")) * 10
        Catch ex As Exception
            Version = 0
        End Try
        Event_Type = ""
        If Version >= 29 Then

            If InitValue(1) = 0 Then
                Select Case TypeNum
                    Case 0
                        Event_Type = "A电源合闸"
                    Case 1
                        Event_Type = "B电源合闸"
                    Case 2
                        Event_Type = "A电源分闸"
                    Case 3
                        Event_Type = "B电源分闸"
                    Case 4
                        Event_Type = "A电源合闸失败"
                    Case 5
                        Event_Type = "B电源合闸失败"
                    Case 6
                        Event_Type = "A电源分闸失败"
                    Case 7
                        Event_Type = "B电源分闸失败"
                    Case 8
                        Event_Type = "开关脱扣报警"
                    Case 9
                        Event_Type = "过压警告"
                    Case 10
                        Event_Type = "强制分断"
                    Case Else
                        Event_Type = " "
                End Select
            Else
                Select Case TypeNum
                    Case 0
                        Event_Type = "A Power Close"
                    Case 1
                        Event_Type = "B Power Close"
                    Case 2
                        Event_Type = "A Power Open"
                    Case 3
                        Event_Type = "B Power Open"
                    Case 4
                        Event_Type = "A Power Failed to Close"
                    Case 5
                        Event_Type = "B Power Failed to Close"
                    Case 6
                        Event_Type = "A Power Failed to Open"
                    Case 7
                        Event_Type = "B Power Failed to Open"
                    Case 8
                        Event_Type = "Trip Alarm"
                    Case 9
                        Event_Type = "Over Volt Alarm"
                    Case 10
                        Event_Type = "Forced Open"
                    Case Else
                        Event_Type = " "
                End Select
            End If
        Else
            If InitValue(1) = 0 Then
                Select Case TypeNum
                    Case 0
                        Event_Type = "A电源合闸"
                    Case 1
                        Event_Type = "B电源合闸"
                    Case 2
                        Event_Type = "A电源合闸失败"
                    Case 3
                        Event_Type = "B电源合闸失败"
                    Case 4
                        Event_Type = "A电源分闸失败"
                    Case 5
                        Event_Type = "B电源分闸失败"
                    Case 6
                        Event_Type = "开关脱扣报警"
                    Case 7
                        Event_Type = "过压警告"
                    Case 8
                        Event_Type = "强制分断"
                    Case Else
                        Event_Type = " "
                End Select
            Else
                Select Case TypeNum
                    Case 0
                        Event_Type = "A Power Close"
                    Case 1
                        Event_Type = "B Power Close"
                    Case 2
                        Event_Type = "A Power Failed to Close"
                    Case 3
                        Event_Type = "B Power Failed to Close"
                    Case 4
                        Event_Type = "A Power Failed to Open"
                    Case 5
                        Event_Type = "B Power Failed to Open"
                    Case 6
                        Event_Type = "Trip Alarm"
                    Case 7
                        Event_Type = "Over Volt Alarm"
                    Case 8
                        Event_Type = "Forced Open"
                    Case Else
                        Event_Type = " "
                End Select
            End If
        End If

    End Function

    ''' <summary>
    ''' Maps the low byte of word 17 to source A status text for codes 0–7. Any other code returns
    ''' an empty string.
    ''' </summary>
    Public Function Event_U1_Type(ByVal TypeNum As Byte) As String
        Event_U1_Type = ""
        If InitValue(1) = 0 Then
            Select Case TypeNum
                Case 0
                    Event_U1_Type = "A电源过压"
                Case 1
                    Event_U1_Type = "A电源缺相"
                Case 2
                    Event_U1_Type = "A电源过频"
                Case 3
                    Event_U1_Type = "A电源欠频"
                Case 4
                    Event_U1_Type = "A电源欠压"
                Case 5
                    Event_U1_Type = "发电机开机"
                Case 6
                    Event_U1_Type = "A电源相序错"
                Case 7
                    Event_U1_Type = "A电源正常"

                Case Else
            End Select
        Else
            Select Case TypeNum
                Case 0
                    Event_U1_Type = "A Power Over Volt"
                Case 1
                    Event_U1_Type = "A Power Loss of Phase"
                Case 2
                    Event_U1_Type = "A Power Over Freq"
                Case 3
                    Event_U1_Type = "A Power Under Freq"
                Case 4
                    Event_U1_Type = "A Power Under Volt"
                Case 5
                    Event_U1_Type = "Gens Start"
                Case 6
                    Event_U1_Type = "A Power Phase Sequence Wrong"
                Case 7
                    Event_U1_Type = "A Power Normal"


            End Select
        End If
    End Function

    ''' <summary>
    ''' Maps the high byte of word 17 to source B status text for codes 0–7, with an empty string
    ''' for any other code.
    ''' </summary>
    Public Function Event_U2_Type(ByVal TypeNum As Byte) As String
        Event_U2_Type = ""
        If InitValue(1) = 0 Then
            Select Case TypeNum
                Case 0
                    Event_U2_Type = "B电源过压"
                Case 1
                    Event_U2_Type = "B电源缺相"
                Case 2
                    Event_U2_Type = "B电源过频"
                Case 3
                    Event_U2_Type = "B电源欠频"
                Case 4
                    Event_U2_Type = "B电源欠压"
                Case 5
                    Event_U2_Type = "负载过流"
                Case 6
                    Event_U2_Type = "B电源相序错"
                Case 7
                    Event_U2_Type = "B电源正常"
                Case Else
            End Select
        Else
            Select Case TypeNum
                Case 0
                    Event_U2_Type = "B Power Over Volt"
                Case 1
                    Event_U2_Type = "B Power Loss of Phase"
                Case 2
                    Event_U2_Type = "B Power Over Freq"
                Case 3
                    Event_U2_Type = "B Power Under Freq"
                Case 4
                    Event_U2_Type = "B Power Under Volt"
                Case 5
                    Event_U2_Type = "Over Current"
                Case 6
                    Event_U2_Type = "B Phase Sequence Wrong"
                Case 7
                    Event_U2_Type = "B Power Normal"


            End Select
        End If
    End Function

    ''' <summary>
    ''' Refills the combo box from Str_C when the language setting is 0, otherwise from Str_E,
    ''' discarding earlier items.
    ''' </summary>
    Public Sub CboAddItems(ByVal cbo As ComboBox, ByVal Str_C() As String, ByVal Str_E() As String)
        cbo.Items.Clear()
        If InitValue(1) = 0 Then
            cbo.Items.AddRange(Str_C)
        Else
            cbo.Items.AddRange(Str_E)
        End If


    End Sub
    ''' <summary>
    ''' Transfers a block with function 9 or 10, using 32-bit addresses and chunks of 104. Only the
    ''' reply CRC is checked; nothing is copied into InData. For function 10, DataLeng counts hex
    ''' characters of the payload string ByteNum, two per byte. A 104-character chunk therefore
    ''' sends 52 bytes, and the next chunk starts at character 104 and address StartAddr + 52. Each
    ''' chunk gets three tries.
    ''' </summary>
    Public Function ReadWriteZiKu(ByVal Addr As Byte, _
                          ByVal FunNum As Byte, _
                          ByVal StartAddr As UInt64, _
                          ByVal DataLeng As UInt64, _
                          Optional ByVal ByteNum As String = "0" _
                        ) As Boolean

        Dim DataBuf(0) As Byte
        Dim DataCount As UInt64 = 0
        Dim ByteCout As Byte
        Dim StartByteCout As Byte
        Dim BufHead As UInt16 = 0 '接收缓冲区起始字节

        Dim ReadDataLeng, CurDataLeng As UInt16
        Dim Finished As Boolean
        Dim TotalChars As UInt16
        DataCount = 0
        BufHead = 0
        ByteCout = 3
        StartByteCout = 3
        On Error GoTo Err_Exit
        Com_Hold = True
        While True
            TotalChars = 104
            If DataLeng > TotalChars Then
                CurDataLeng = TotalChars
            Else
                CurDataLeng = DataLeng
            End If
            ' During a picture write the progress bar gains 4 per chunk but stops at the first
            ' value of 96 or more, so it never passes 99.
            If ComCmd.WritePicture Then
                If FrmMain.ToolStripProgressBar1.Value < 96 Then
                    FrmMain.ToolStripProgressBar1.Value = FrmMain.ToolStripProgressBar1.Value + 4
                End If
            End If
            Do
                Finished = False
                If Com_Err Then
                    GoTo Err_Exit
                End If
                ' Function 9 frame: address, function, four address bytes high first, two length
                ' bytes, then CRC low and high, 10 bytes in all.
                If FunNum = 9 Then
                    ReDim DataBuf(9)
                    DataBuf(0) = Addr
                    DataBuf(1) = FunNum
                    DataBuf(2) = StartAddr >> 24
                    DataBuf(3) = (StartAddr >> 16) And &HFF
                    DataBuf(4) = (StartAddr >> 8) And &HFF
                    DataBuf(5) = (StartAddr) And &HFF
                    DataBuf(6) = (CurDataLeng) >> 8
                    DataBuf(7) = (CurDataLeng) And &HFF
                    CRCH = &HFF : CRCL = &HFF
                    Dim k As UInt16
                    For k = 0 To 7
                        Calc_CRC(DataBuf(k))
                    Next
                    DataBuf(8) = CRCL
                    DataBuf(9) = CRCH
                ElseIf FunNum = 10 Then
                    ' Function 10 frame: address, function, four address bytes, one byte count,
                    ' the payload bytes, then CRC. A 104-character chunk gives 7 + 52 + 2 = 61
                    ' bytes.
                    ReDim DataBuf(7 + CurDataLeng / 2 + 1)

                    DataBuf(0) = Addr
                    DataBuf(1) = FunNum
                    DataBuf(2) = (StartAddr + DataCount / 2) >> 24
                    DataBuf(3) = ((StartAddr + DataCount / 2) >> 16) And &HFF
                    DataBuf(4) = ((StartAddr + DataCount / 2) >> 8) And &HFF
                    DataBuf(5) = (StartAddr + DataCount / 2) And &HFF
                    DataBuf(6) = (CurDataLeng / 2)
                    If CurDataLeng = 0 Then
                        DataBuf(7) = "&h" & ByteNum.Substring(2 * DataCount, 2)
                    ElseIf CurDataLeng / 2 >= 1 Then
                        Dim k As UInt16
                        For k = 0 To (CurDataLeng / 2 - 1)
                            ' Each payload byte is parsed from two hex characters of ByteNum, so
                            ' the string must hold only hex digits.
                            DataBuf(7 + k) = "&h" & ByteNum.Substring(2 * k + DataCount, 2)
                        Next
                    End If
                    CRCH = &HFF : CRCL = &HFF
                    Dim k2 As UInt16
                    For k2 = 0 To (6 + CurDataLeng / 2)
                        Calc_CRC(DataBuf(k2))
                    Next
                    DataBuf((7 + CurDataLeng / 2)) = CRCL
                    DataBuf((8 + CurDataLeng / 2)) = CRCH
                End If


                COM.WriteTimeout = 1000

                COM.ReadTimeout = 1000

                COM.DiscardOutBuffer()
                COM.DiscardInBuffer()
                COM.Write(DataBuf, 0, DataBuf.Length)

                ' The reply buffer size chosen here is what the wait below compares BytesToRead
                ' against.
                ReDim DataBuf(9)
                If FunNum = 10 Then
                    ReDim DataBuf(7 + CurDataLeng + 2 \ 2)
                End If
                Tmr_Rxd_Flag = False
                Tmr_Rxd.Interval = 1000
                Tmr_Rxd.Enabled = True
                Do While (COM.BytesToRead <> DataBuf.Length And Not Tmr_Rxd_Flag)
                    Application.DoEvents()
                Loop
                Tmr_Rxd.Enabled = False
                COM.Read(DataBuf, 0, DataBuf.Length)
                COM.DiscardInBuffer()
                CRCH = &HFF : CRCL = &HFF
                For ReadDataLeng = 0 To DataBuf.Length - 3 '算CRC
                    Calc_CRC(DataBuf(ReadDataLeng))
                    Application.DoEvents()
                Next

                If DataBuf(DataBuf.Length - 2) = CRCL And DataBuf(DataBuf.Length - 1) = CRCH Then
                    Finished = True
                End If
                If Finished Then Exit Do
                ByteCout -= 1
            Loop While ByteCout > 0
            ' All three tries failed for this chunk, so the whole transfer fails.
            If ByteCout <= 0 Then
                GoTo Err_Exit
            End If
            If DataLeng <= TotalChars Then Exit While
            DataCount = DataCount + TotalChars
            DataLeng = DataLeng - TotalChars
            ' The next chunk gets its own three tries.
            ByteCout = 3
        End While
        ' Reached only after every chunk passed its CRC.
        Finished = True
Err_Exit:

        If Not Finished Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If
        Com_Hold = False
        Return Finished
    End Function

    ''' <summary>
    ''' Returns the configuration name stored in FileName. It first loads the file as XML, with no
    ''' external resources resolved, and takes the trimmed text of the first ConName element. If
    ''' that load or lookup throws, the file is read as delimited text instead. There the first
    ''' field whose trimmed text starts with "CON" in any case gives the text after its first "=". A
    ''' field shorter than three characters throws in Substring, which ends the scan through the
    ''' Catch. Without a match the result is Nothing.
    ''' </summary>
    Public Function LoadConfigsName(ByVal FileName As String) As String
        Dim F_Handle As Integer
        Dim st2 As String
        st2 = ""

        Dim doc As New System.Xml.XmlDocument()
        Try
            doc.XmlResolver = Nothing
            doc.Load(FileName)
            Dim ConfigNameNode As Xml.XmlNode = doc.SelectSingleNode("//ConName")
            LoadConfigsName = Trim(ConfigNameNode.InnerText)
            Exit Function
        Catch ex As Exception
        Finally
            doc = Nothing
        End Try

        Try
            F_Handle = FreeFile()
            FileOpen(F_Handle, FileName, OpenMode.Input)
            Do While (Not EOF(F_Handle))
                Input(F_Handle, st2)
                If Trim(st2).Substring(0, 3).ToUpper = "CON" Then
                    LoadConfigsName = st2.Substring(st2.IndexOf("=") + 1)
                    Exit Function
                End If
            Loop
        Catch ex As Exception
        Finally
            FileClose(F_Handle)
        End Try

        Return LoadConfigsName
    End Function

    ''' <summary>
    ''' Reads module information with function 4. Words 0–9 give a 20-character name and words 10–14
    ''' a 10-character version, each word yielding its high byte then its low byte as characters.
    ''' ContrMonitorName steers ReadModConfig's BQ3H branch, and ContrMonitorSofVersion chooses
    ''' Event_Type's table.
    ''' </summary>
    Public Function ReadMoudleInfo() As Boolean
        If ReadWriteData(ModAddr, 4, Addr_ModuleInfo_Fun04, ModuleInfo_Fun04.总数, 0) = False Then
            Return False

        End If

        Dim i As Integer

        Dim bstr As String = ""
            For i = 0 To 9
                bstr = bstr & Chr((InData(i) >> 8))
                bstr = bstr & Chr(InData(i) And &HFF)
            Next
            ContrMonitorName = Trim(bstr)
            bstr = ""
            For i = 10 To 14
                bstr = bstr & Chr((InData(i) >> 8))
                bstr = bstr & Chr(InData(i) And &HFF)
            Next
        ContrMonitorSofVersion = Trim(bstr)


        Return True
    End Function
    ''' <summary>
    ''' Appends msg to Log.txt and Error.txt in the all-users application data folder. Log.txt is
    ''' written only when it already exists, while Error.txt is created on first use. Errors while
    ''' writing are ignored.
    ''' </summary>
    Public Sub debugPrint(ByVal msg As String, Optional ByVal exceptionFlag As Boolean = False)
        Dim logPath As String = ""
        Dim exceptionPath As String = ""
        If exceptionFlag Or debugLogFile Then
            logPath = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & Chr(92) & "Log.txt"
            exceptionPath = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & Chr(92) & "Error.txt"
        End If
        ' Exception messages always go to Error.txt and also go to Log.txt when it exists. With
        ' debugException off, an exception message falls to the ordinary path and reaches only
        ' Log.txt.
        If exceptionFlag And debugException Then
            Try
                ' Once a file passes 512 × 1024 = 524288 bytes, it is copied to its own name plus
                ' a timestamp and ".txt", then emptied by File.Create before the append.
                If System.IO.File.Exists(exceptionPath) AndAlso FileLen(exceptionPath) > 512 * 1024 Then
                    FileCopy(exceptionPath, exceptionPath & Format(Now(), "yyyyMMddHHmmss") & ".txt")
                    System.IO.File.Create(exceptionPath).Dispose()
                End If
                System.IO.File.AppendAllText(exceptionPath, msg & vbCrLf)

                If System.IO.File.Exists(logPath) Then
                    If FileLen(logPath) > 512 * 1024 Then
                        FileCopy(logPath, logPath & Format(Now(), "yyyyMMddHHmmss") & ".txt")
                        System.IO.File.Create(logPath).Dispose()
                    End If
                    System.IO.File.AppendAllText(logPath, msg & vbCrLf)
                End If
            Catch ex As Exception
            End Try
        Else
            ' Ordinary messages need both flags. Log.txt is never created here, so logging stays
            ' off until the file exists.
            If debugFlag = False Then Exit Sub
            If debugLogFile = False Then Exit Sub
            Try

                If System.IO.File.Exists(logPath) Then
                    If FileLen(logPath) > 512 * 1024 Then
                        FileCopy(logPath, logPath & Format(Now(), "yyyyMMddHHmmss") & ".txt")
                        System.IO.File.Create(logPath).Dispose()
                    End If
                    System.IO.File.AppendAllText(logPath, msg & vbCrLf)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Renders each byte as two uppercase hex digits, each preceded by a space. For example,
    ''' {&amp;H01, &amp;HAB} gives " 01 AB", and Nothing or an empty array gives "".
    ''' </summary>
    Public Function ByteArray2HexString(ByVal data As Byte()) As String
        Dim s As String = ""
        Dim s1 As String = ""
        If Not (data Is Nothing) AndAlso data.Length > 0 Then
            For Each b As Byte In data
                s1 = Hex(b)
                If s1.Length = 1 Then s1 = "0" + s1
                s &= " " & s1
            Next
        End If
        Return s
    End Function


End Module
