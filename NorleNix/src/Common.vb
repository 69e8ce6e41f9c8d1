' Keeps the program's shared state in Shared fields: UI handles, connection settings, language and
' command flags. It also provides helpers that other code calls without an instance. The UI
' helpers marshal message, progress and refresh calls onto the thread that owns Frm_MDI, so
' Frm_MDI, ProgressBar and ButtonCancel must be assigned before those helpers run. ReadWriteData
' builds Modbus RTU frames and signs them with Calc_CRC and ShiftR through the shared CRCH/CRCL
' register. It waits on the serial port COM with the Tmr_Rxd timer and leaves reply words in
' InData and the outcome in ComData_Err. Localized text comes from parallel Chinese, Traditional
' Chinese and English arrays chosen by Language, and the Overridable members are hooks for derived
' classes.
Imports System.IO
Public Class Common

    Public Shared CurveIndex As Object = 0

    Public Shared TCPClient As ModbusTCP

    ''' <summary>
    ''' Starts as Simplified Chinese. GetDisplayStr and Info treat any value other than the two
    ''' Chinese members as English.
    ''' </summary>
    Public Shared Language As _Language = _Language.简体中文
    Public Enum _Language
        简体中文 = 0
        英文 = 1
        繁体中文 = 2
    End Enum

    Public Shared Frm_MDI As Form
    Public Shared TopLable As Label

    ''' <summary>
    ''' Shared WithEvents form that UI_Set_fr_From re-shows. It is created once when the class is
    ''' first used.
    ''' </summary>
    Public Shared WithEvents fr As New Form

    Public Shared Tree As TreeView
    Public Shared ProgressBar As ToolStripProgressBar
    Public Shared MainMenu As MenuStrip

    Public Shared MainTool As ToolStrip
    Public Shared ButtonCancel As Button
    Public Shared ToolStripLabel4 As ToolStripLabel
    Public Shared ToolStripTextBox4 As ToolStripTextBox

    Public Shared inPw As InPW

    Public Shared ip1 As Integer
    Public Shared ip2 As Integer
    Public Shared ip3 As Integer
    Public Shared ip4 As Integer
    Public Shared ComPort As String

    ''' <summary>
    ''' Six entries, indexes 0 to 5.
    ''' </summary>
    Public Shared InitValue(5) As String   '设置label编号 例如：label1
    Public Shared StopBits As Integer = 1

    ''' <summary>
    ''' Two by two array, indexes 0 to 1 in each dimension.
    ''' </summary>
    Public Shared OperatePW(1, 1) As String
    Public Shared OperatePower As Byte

    Public Shared _BaudRate As Integer = 9600
    Public Shared _Parity As Integer = 0

    Public Shared WriteModaddr As Integer
    Public Shared TestConnect As Boolean = False    '测试通讯是否打开
    Public Shared CancelFlag As Boolean = False
    Public Shared ModAddr As Byte
    Public Shared CommOk As Boolean = False

    Public Const picWidth = 132
    Public Const picHeight = 64
    ''' <summary>
    ''' The upper bounds are picHeight / 8 - 1 = 7 and picWidth - 1 = 131, giving 8 by 132 bytes.
    ''' </summary>
    Public Shared PicData(picHeight / 8 - 1, picWidth - 1) As Byte

    Public Shared warnFrm As Form
    Public Shared warnFrmShow As Boolean = False

    Public Shared userPagePic As Bitmap
    Public Shared JZCSFlag As Boolean = False

    Public Shared FirstConnect As Boolean

    ''' <summary>
    ''' One 16-bit CRC register split into low and high bytes and shared by every caller of
    ''' Calc_CRC. Each frame starts by setting both to &amp;HFF.
    ''' </summary>
    Public Shared CRCL, CRCH As Byte

    Public Shared USB_Com As Boolean            'USB 通讯
    Public Shared TCP_IP As Boolean             'TCP/IP通讯

    Public Shared YzCode As Byte
    Public Shared WorkNum As Byte = 1
    Public Shared TCPYzCode As Byte

    Public Shared ReadValueFlag As Boolean

    Public Shared RemoteContorlFlag As Short = 1
    Public Shared RemoteContorlValue As Short = 1

    ''' <summary>
    ''' Nineteen words, indexes 0 to 18.
    ''' </summary>
    Public Shared ModuleData(18) As UShort
    ''' <summary>
    ''' Groups command flags and counters as instance fields. JZFFFFEnable is Shared, so it holds
    ''' one value for all Cmd instances, ComCmd included.
    ''' </summary>
    Public Structure Cmd
        Public RConfig As Boolean                                 '10读配置
        Public WConfig As Boolean                                 '11写配置
        Public RemoteControl As UInteger                          '12遥控开关机
        Public RData As Byte                                      '13半图遥控
        Public RModeConfig As Boolean                            '14参数设置
        Public ClrEventLog As Boolean                             '15清除事件记录
        Public ReadEventLog As Boolean                           '16读取事件记录
        Public ReadJZData As Boolean                              '18查询控制器当前参数
        Public WriteJZData As UInteger

        Public WritePicture As Boolean                            '12写画面
        Public RMonitorConfig As Boolean                               '9读出厂控制器配置
        Public times As UInt16                                             '次数
        Public ReadModuleInfo As Boolean
        Public WriteClearFlash As Boolean
        Public WriteChars As Boolean
        Public WriteLangString As Boolean
        Public ReadUcode As Boolean
        Public ReadMoreEventLog_Big As Boolean
        Public ReadMoreEventLog_Small As Boolean
        Public ClrMoreEventLog As Boolean
        Public OnCommunicationSet As Boolean
        Public Shared JZFFFFEnable As Boolean = False
    End Structure

    Public Shared 公共故障报警 As Boolean
    Public Shared 公共警告报警 As Boolean
    Public Shared ComCmd As Cmd
    Public Shared ComStyle As Byte
    ''' <summary>
    ''' Declared without a value, so it starts at 0, which matches no _ComType member until it is
    ''' assigned.
    ''' </summary>
    Public Shared ComType As _ComType
    Public Shared Tmr_Rxd_Flag As Boolean
    Public Shared Com_Hold As Boolean
    ''' <summary>
    ''' Starts True, so ReadWriteData gives up at its first try until other code clears this.
    ''' </summary>
    Public Shared Com_Err As Boolean = True   '通讯错误码
    Public Shared Com_Refresh As Boolean = False
    Public Shared ComData_Err As Boolean = True
    Public Shared COM As System.IO.Ports.SerialPort


    Public Shared ReadContrName As Boolean = False
    Public Shared ContrMonitorName As String
    Public Shared ContrMonitorSofVersion As String
    Public Shared ContrMonitorSofVersionNum As UInt16
    Public Shared ContrMonitorSofVersionDate As String
    Public Shared ContrMonitorHardVersion As String
    Public Shared ContrMonitorHardVersionDate As String

    Public Shared debugFlag As Boolean = True
    Public Shared debugLogFile As Boolean = True
    Public Shared debugException As Boolean = True

    ''' <summary>
    ''' String names of controller types. InitType is the only instance field; the rest are
    ''' constants.
    ''' </summary>
    Structure ContrType
        Public Const BQ3H As String = "BQ3H"
        Public Const BQ1 As String = "BQ1"
        Public Const FPC1700 As String = "FPC1700"
        Public Const HWP22 As String = "HWP22"
        Public Const HAT520 As String = "HAT520N"
        Public Const HAT530 As String = "HAT530N"
        Public Const HAT560 As String = "HAT560N"
        Public Const HAT560NBC As String = "HAT560NBC"
        Public Const HAT552 As String = "HAT552"
        Public Const HAT553LT As String = "HAT553LT"
        Public Const HAT530P As String = "HAT530P"
        Public Const HAT700BI As String = "HAT700BI"
        Public Const HAT700I As String = "HAT700I"
        Public Const HAT700B As String = "HAT700B"
        Public Const HAT700 As String = "HAT700"
        Public Const HAT700S As String = "HAT700S"
        Public Const HAT833 As String = "HAT833"
        Public Const HAT832 As String = "HAT832"
        Public Const HAT821 As String = "HAT821"
        Public Const HAT880 As String = "HAT880"
        Public Const HAT880S As String = "HAT880S"
        Public Const HAT820S As String = "HAT820S"
        Public Const HAT600PBI As String = "HAT600PBI"
        Public Const HAT600PI As String = "HAT600PI"
        Public Const HAT600PB As String = "HAT600PB"
        Public Const HAT600P As String = "HAT600P"
        Public Const HAT600PS As String = "HAT600PS"

        Public InitType As String
    End Structure

    ''' <summary>
    ''' Numeric controller codes. getContrType turns only some of these values into ContrType
    ''' strings.
    ''' </summary>
    Enum Enum_ContrName
        HAT700BI = &H0
        HAT700I = &H1
        HAT700B = &H2
        HAT700 = &H3
        HAT700S = &H4
        HAT520 = &H208
        HAT530 = &H212
        HAT560 = &H560
        HAT553 = &H229
        HAT552 = &H228
        HAT553LT = &H611
        HAT821 = &H64
        HAT832 = &H6E
        HAT833 = &H78
        HAT880 = &HB4
        HAT880S = &HB5
        HAT820 = &H14
        HAT820S = &H15
        HAT600PBI = &HC8
        HAT600PI = &HC9
        HAT600PB = &HCA
        HAT600P = &HCB
        HAT600PS = &HCC
    End Enum

    Public Enum _ComType
        COM = 1
        USB = 2
        TCP_IP = 3
        Cloud = 4
    End Enum

#Region "信息提示"
    Enum info_Text
        提示
    End Enum

    ''' <summary>
    ''' These three arrays are indexed by info_Text values, so they must keep the enum's length and
    ''' order.
    ''' </summary>
    Public Shared info_Text_C() As String = {
        "提示"
    }

    Public Shared info_Text_TW() As String = {
    "提示"
    }

    Public Shared info_Text_E() As String = {
        "Info"
    }
#End Region

#Region "窗体刷新UI线程"
    ''' <summary>
    ''' Applies the culture to the form and then to each of its MDI children. SetLanguage reports
    ''' failure by returning False rather than throwing, and that result is not checked here.
    ''' </summary>
    Public Sub changeLanguage(ByVal languageName As String, ByVal frm As Form)
        Try
            NorleNix.LanguageHelper.SetLanguage(languageName, frm) '默认窗体
            For Each f_child As Form In frm.MdiChildren
                NorleNix.LanguageHelper.SetLanguage(languageName, f_child)
            Next
        Catch eT As Exception
            Throw eT
        End Try

    End Sub

    ''' <summary>
    ''' Maps a numeric controller code to its ContrType string. Example: &amp;HCB gives "HAT600P".
    ''' Any code not listed returns an empty string.
    ''' </summary>
    Public Shared Function getContrType(val As UInt16) As String
        Select Case val
            Case &HC8
                Return Common.ContrType.HAT600PBI
            Case &HC9
                Return ContrType.HAT600PI
            Case &HCA
                Return ContrType.HAT600PB
            Case &HCB
                Return ContrType.HAT600P
            Case &HCC
                Return ContrType.HAT600PS
            Case &H228
                Return Common.ContrType.HAT552
            Case &H229
                Return Common.ContrType.BQ1
            Case &H611
                Return Common.ContrType.HAT553LT
            Case &H22A
                Return Common.ContrType.HWP22
            Case Else
                Return ""
        End Select
    End Function

    Public Delegate Sub De_MsgboxShow(ByVal str As String)

    ''' <summary>
    ''' Marshals onto the thread that owns Frm_MDI with a blocking Invoke, so the caller waits until
    ''' the box is closed.
    ''' </summary>
    Public Shared Sub MsgboxShow(ByRef msg As String)
        If (Frm_MDI.InvokeRequired) Then
            Dim de As De_MsgboxShow = New De_MsgboxShow(AddressOf UI_MsgboxShow)
            Frm_MDI.Invoke(de, New Object() {msg})
        Else
            UI_MsgboxShow(msg)
        End If
    End Sub
    Public Shared Sub UI_MsgboxShow(ByVal str As String)
        MsgBox(str, MsgBoxStyle.Information, Common.Info(Common.info_Text.提示))
    End Sub

    Public Delegate Sub De_ProgressBarShow(ByVal value As Integer)
    ''' <summary>
    ''' A value below zero hides the bar. Any other value must lie inside the bar's Minimum to
    ''' Maximum range, or setting Value throws.
    ''' </summary>
    Public Shared Sub ProgressBarShow(ByVal value As Integer)
        If (Frm_MDI.InvokeRequired) Then
            Dim de As De_ProgressBarShow = New De_ProgressBarShow(AddressOf UI_ProgressBarShow)
            Frm_MDI.Invoke(de, value)
        Else
            UI_ProgressBarShow(value)
        End If
    End Sub
    Public Shared Sub UI_ProgressBarShow(ByVal value As Integer)
        If value < 0 Then
            ProgressBar.Value = 0
            ProgressBar.Visible = False
        Else
            ProgressBar.Visible = True
            ProgressBar.Value = value
        End If

        ' Records the requested value, negatives included, even though the bar itself shows 0 when
        ' hidden.
        ProBarCurrentValue = value
    End Sub

    Public Delegate Sub De_ChangeTreeview()
    Public Delegate Sub De_Set_fr_From()
    Public Delegate Sub De_Set_Button(ByVal isShow As Boolean)
    Public Shared Sub FromRefresh()
        If (Frm_MDI.InvokeRequired) Then
            Dim de As De_Set_fr_From = New De_Set_fr_From(AddressOf UI_Set_fr_From)
            Frm_MDI.Invoke(de, New Object() {})
        Else
            UI_Set_fr_From()
        End If
    End Sub
    ''' <summary>
    ''' Hiding and then showing fr again forces it to be displayed anew.
    ''' </summary>
    Public Shared Sub UI_Set_fr_From()
        If Not fr Is Nothing Then
            fr.Visible = False
            fr.Visible = True
        End If
    End Sub
    Public Shared Sub ExitButtonShow(ByVal isShow As Boolean)
    End Sub
    ''' <summary>
    ''' ButtonCancel must be assigned before this is called.
    ''' </summary>
    Public Shared Sub Set_Button(ByVal isShow As Boolean)
        If isShow Then
            ButtonCancel.Visible = True
        Else
            ButtonCancel.Visible = False
        End If
    End Sub

    Public Shared Sub SetTittleName(ByVal str As String)
        ' The window title becomes the given text followed by three spaces, V and the
        ' application's product version.
        Frm_MDI.Text = str & "   V" & Application.ProductVersion
    End Sub

    ''' <summary>
    ''' Feeds one byte into the CRC-16 used by Modbus RTU, bit by bit. When the bit about to be
    ''' shifted out is 1, the register is shifted right and then XORed with &amp;HA001, applied as
    ''' &amp;HA0 on the high byte and &amp;H01 on the low byte. Otherwise it is only shifted.
    ''' </summary>
    Public Shared Sub Calc_CRC(ByVal Va As Byte)

        CRCL = CRCL Xor Va
        For i As Integer = 0 To 7
            If (CRCL And 1) = 1 Then
                ShiftR(CRCH, CRCL)
                CRCH = CRCH Xor &HA0
                CRCL = CRCL Xor &H1
            Else
                ShiftR(CRCH, CRCL)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shifts the 16-bit value VH:VL right by one bit, carrying VH's lowest bit into VL's top bit.
    ''' Example: VH = &amp;H01, VL = &amp;H00 gives VH = &amp;H00, VL = &amp;H80.
    ''' </summary>
    Public Shared Sub ShiftR(ByRef VH As Byte, ByRef VL As Byte)
        VL = VL \ 2
        If (VH And 1) = 1 Then
            VL = VL Or &H80
        End If
        VH = VH \ 2
    End Sub

#End Region


    ''' <summary>
    ''' Index is checked only against Str_C, so the other two arrays must be at least as long. An
    ''' Index past the end gives "******".
    ''' </summary>
    Public Shared Function GetDisplayStr(ByVal Str_C() As String, ByVal Str_TW() As String, ByVal Str_E() As String, ByVal Index As Integer)
        If Index > Str_C.Length - 1 Then
            Return "******"
        Else
            If Language = _Language.简体中文 Then
                Return (Str_C(Index))
            ElseIf Language = _Language.繁体中文 Then
                Return (Str_TW(Index))
            Else
                Return (Str_E(Index))
            End If
        End If
    End Function

    ''' <summary>
    ''' Busy-waits num milliseconds while pumping messages, since one millisecond is 10000 ticks.
    ''' Example: 500 waits until 5,000,000 ticks have passed. Other event handlers can run during
    ''' the wait.
    ''' </summary>
    Public Shared Sub DelayTime(ByVal num As Long)
        Dim startTime As Date = Date.Now
        Do

            Application.DoEvents()
            Dim endtime As Date = Date.Now
            If endtime.Ticks - startTime.Ticks >= num * 10000 Then Exit Do

        Loop
    End Sub

    ''' <summary>
    ''' Starts the named executable from the application's startup folder only if it exists, and any
    ''' error is ignored.
    ''' </summary>
    Public Shared Sub OpenHAT800Series()
        Try
            Dim hat800Path As String = Application.StartupPath & "\HAT800.exe"
            If (FileIO.FileSystem.FileExists(hat800Path)) Then
                Process.Start(hat800Path)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes go to Log.txt and Error.txt in the all-users application data folder. Nothing is
    ''' written unless exceptionFlag or debugLogFile is True.
    ''' </summary>
    Public Shared Sub debugPrint(ByVal msg As String, Optional ByVal exceptionFlag As Boolean = False)
        Dim logPath As String = ""
        Dim exceptionPath As String = ""
        If (exceptionFlag = True) Or (debugLogFile = True) Then
            logPath = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\Log.txt"
            exceptionPath = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\Error.txt"
        Else
            Return
        End If

        ' Exception messages always go to Error.txt here. They are copied to Log.txt only when
        ' that file already exists.
        If (exceptionFlag = True) And (debugException = True) Then
            Try
                ' The size limit is 1024*1024\2 = 524288 bytes. A larger file is copied to its own
                ' name followed by a yyyyMMddHHmmss stamp and ".txt", then emptied. A missing Error.txt
                ' is created by the append.
                If File.Exists(exceptionPath) AndAlso FileSystem.FileLen(exceptionPath) > 1024 * 1024 \ 2 Then
                    FileSystem.FileCopy(exceptionPath, exceptionPath & Format(Now, "yyyyMMddHHmmss") & ".txt")
                    System.IO.File.Create(exceptionPath).Dispose()
                End If
                File.AppendAllText(exceptionPath, msg & vbCrLf)

                If File.Exists(logPath) Then
                    If FileSystem.FileLen(logPath) > 1024 * 1024 \ 2 Then
                        FileSystem.FileCopy(logPath, logPath & Format(Now, "yyyyMMddHHmmss") & ".txt")
                        System.IO.File.Create(logPath).Dispose()
                    End If
                    File.AppendAllText(logPath, msg & vbCrLf)
                End If

            Catch ex As Exception

            End Try
        Else
            ' Ordinary messages, and exception messages while debugException is False, need both
            ' debugFlag and debugLogFile. They too go only to an existing Log.txt, since this
            ' method never creates that file. File errors are swallowed.
            If debugFlag = True Then
                Try
                    If debugLogFile = True Then
                        If File.Exists(logPath) Then
                            If FileSystem.FileLen(logPath) > 1024 * 1024 \ 2 Then
                                FileSystem.FileCopy(logPath, logPath & Format(Now, "yyyyMMddHHmmss") & ".txt")
                                System.IO.File.Create(logPath).Dispose()
                            End If
                            File.AppendAllText(logPath, msg & vbCrLf)
                        End If
                    End If
                Catch ex As Exception
                End Try


            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks up the text for the enum value in the array for the current language. Example: 提示 is
    ''' 0, so English gives "Info".
    ''' </summary>
    Public Shared Function Info(ByVal inftxt As info_Text) As String
        If Language = _Language.简体中文 Then
            Return info_Text_C(inftxt)
        ElseIf Language = _Language.繁体中文 Then
            Return info_Text_TW(inftxt)
        Else
            Return info_Text_E(inftxt)
        End If
    End Function


    Public Shared ProBarCurrentValue As Integer

    ''' <summary>
    ''' The base versions of these hooks do nothing, and the file functions return the default
    ''' False. Derived classes override them.
    ''' </summary>
    Public Overridable Sub LoadTree(ByRef TV As TreeView)

    End Sub

    Public Overridable Sub TreeViewEvents(ByVal e As System.Windows.Forms.TreeViewEventArgs)

    End Sub

    Public Overridable Sub Main_Cycle()

    End Sub


    Public Overridable Function SaveFile(ByVal FileName As String) As Boolean
    End Function

    Public Overridable Function LoadFile(ByVal FileName As String) As Boolean
    End Function

    Public Overridable Function ConvertConfigFile(ByVal Filename As String, ByVal tempStr As String) As Boolean
    End Function

#Region "Modbus 读写"
    ''' <summary>
    ''' The 16-bit words of the last reply, one per register, high byte first. A function 3 read
    ''' longer than one chunk lands at the same word offsets as its registers.
    ''' </summary>
    Public Shared InData() As UInt16 = {}

    ''' <summary>
    ''' Reinterprets a 32-bit value as signed: 4294967295 gives -1 and 2147483648 gives
    ''' -2147483648.
    ''' </summary>
    Public Shared Function Cint32(ByVal Data As UInt32) As Int32
        If Data >= 2147483648UI Then
            Cint32 = Data - 4294967296L
        Else
            Cint32 = Data
        End If
    End Function

    ''' <summary>
    ''' Sends a Modbus request over COM and stores the reply's 16-bit words in InData. Function 3
    ''' requests are split into chunks of 120 registers. Each chunk is resent while the reply CRC
    ''' does not match, up to three tries. Returns True only when every chunk's reply passed its
    ''' CRC, and ComData_Err is set to the opposite. For function 6, DataLeng is the
    ''' value written. The progress bar moves from ProBarStart towards ProBarEnd as the chunks
    ''' arrive; a ProBarStart of -1 leaves it alone.
    ''' </summary>
    Public Shared Function ReadWriteData(ByVal Addr As Byte, _
                              ByVal FunNum As Byte, _
                              ByVal StartAddr As UInt16, _
                              ByVal DataLeng As UInt16, _
                              ByVal ByteNum As UInt16, _
                              ByVal ProBarStart As Integer, _
                              ByVal ProBarEnd As Integer _
                            ) As Boolean
        Dim DataBuf() As Byte
        Dim DataCount As UInt16
        Dim ByteCout As Byte
        Dim StartByteCout As Byte
        Dim BufHead As UInt16 = 0 '接收缓冲区起始字节
        ' Kept at the original length because DataLeng shrinks as chunks are sent, and the
        ' progress ratio needs the full total.
        Dim TotalLeng As UInt16 = DataLeng '进度条用的总长度

        Dim ReadDataLeng, CurDataLeng As UInt16
        Dim Finished As Boolean
        ' The chunk size in registers.
        Dim TotalChars As UInt16 = 120
        DataCount = 0
        BufHead = 0
        ' Counts down the tries left for the current chunk.
        ByteCout = 3
        StartByteCout = 3
        ' A port timeout or any other runtime error jumps to Err_Exit, which reports the current
        ' Finished value.
        On Error GoTo Err_Exit
        ' Stays True while the exchange runs and is cleared at Err_Exit.
        Com_Hold = True
        If ProBarStart >= 0 Then ProgressBarShow(ProBarStart)
        While True
            ' Only function 3 is split. Example with DataLeng 250: 120 registers at StartAddr, 120
            ' at StartAddr + 120, then 10 at StartAddr + 240, each landing in InData at the same
            ' word offsets.
            If DataLeng > TotalChars And FunNum = 3 Then
                CurDataLeng = TotalChars
            Else
                CurDataLeng = DataLeng
            End If
            Do
                Finished = False
                ' Checked before every try, so setting Com_Err elsewhere stops the read at the
                ' next try.
                If Com_Err Then
                    GoTo Err_Exit
                End If
                ' ByteNum is the expected reply length: address, function, byte count, data and
                ' two CRC bytes. Functions 3, 4 and 11 return two bytes per register, function 1
                ' one byte per 8 coils rounded up, and functions 5 and 6 echo an 8-byte frame.
                ' BufHead is the number of data bytes and StartByteCout is where they start.
                If ByteNum = 0 Then
                    If FunNum = 3 Or FunNum = 11 Or FunNum = 4 Then
                        ByteNum = CurDataLeng * 2 + 5
                        BufHead = ByteNum - 5
                        StartByteCout = 3
                    ElseIf FunNum = 1 Then
                        ' Example: 10 coils gives 10 \ 8 + 1 = 2 data bytes, so ByteNum is 7 and
                        ' BufHead is 2.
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
                    ' A caller-given ByteNum is taken as data plus five framing bytes, with data
                    ' starting at byte 3.
                    BufHead = ByteNum - 5
                    StartByteCout = 3
                End If
                ' The request is always eight bytes: address, function, start address high and
                ' low, count (or the value for function 6) high and low, then CRC low and high.
                ' Example: StartAddr 100 with DataCount 120 sends &H00 &HDC as the address.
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

                COM.WriteTimeout = 1000
                COM.ReadTimeout = 1000
                ' Clearing both buffers ensures the bytes read next belong to this request only.
                COM.DiscardOutBuffer()
                COM.DiscardInBuffer()
                COM.Write(DataBuf, 0, 8)

                ' Reached only for a function not handled above when the caller passed no ByteNum.
                ' The request is sent without waiting for a reply and the method returns False
                ' directly, skipping Err_Exit.
                If ByteNum = 0 Then
                    Return Finished
                End If
                ReDim DataBuf(ByteNum - 1)
                ' The wait ends only when exactly ByteNum bytes are buffered or the 1 s timer
                ' fires. If nothing arrived, Read throws TimeoutException after ReadTimeout and On
                ' Error jumps to Err_Exit.
                Tmr_Rxd_Flag = False
                Tmr_Rxd.Interval = 1000
                Tmr_Rxd.Enabled = True
                Do While (COM.BytesToRead <> ByteNum And Not Tmr_Rxd_Flag)
                    Application.DoEvents()
                Loop
                Tmr_Rxd.Enabled = False
                COM.Read(DataBuf, 0, ByteNum)
                ' Drops any bytes beyond ByteNum so that they cannot prefix the next reply.
                COM.DiscardInBuffer()
                CRCH = &HFF : CRCL = &HFF
                For ReadDataLeng = 0 To ByteNum - 3 '算CRC
                    Calc_CRC(DataBuf(ReadDataLeng))
                    Application.DoEvents()
                Next
                ' The CRC's low byte comes first on the wire, matching how the request is built.
                If DataBuf(ByteNum - 2) = CRCL And DataBuf(ByteNum - 1) = CRCH Then
                    ' Each register is stored as one word, high byte first: bytes &H12 &H34 give
                    ' &H1234 at InData(register index + DataCount).
                    For ReadDataLeng = 0 To BufHead - 1 Step 2
                        ' InData only grows, so words from an earlier, longer read remain past the
                        ' new data.
                        If ReadDataLeng \ 2 + DataCount > InData.GetLength(0) - 1 Then
                            ReDim Preserve InData(ReadDataLeng \ 2 + DataCount)
                        End If
                        InData(ReadDataLeng \ 2 + DataCount) = DataBuf(ReadDataLeng + StartByteCout)
                        InData(ReadDataLeng \ 2 + DataCount) = (CUInt(InData(ReadDataLeng \ 2 + DataCount)) << 8) + DataBuf(ReadDataLeng + 1 + StartByteCout)
                    Next
                    Finished = True
                End If
                If Finished Then Exit Do
                ' A CRC mismatch uses up one try and resends the same chunk.
                ByteCout -= 1
            Loop While ByteCout > 0
            ' A chunk that failed all its tries fails the whole read.
            If Not Finished Then GoTo Err_Exit
            ' A function 3 read moves the bar by the share of its registers done so far; any
            ' other function ends it at ProBarEnd.
            If ProBarStart >= 0 Then
                If FunNum = 3 Then
                    ' Example with ProBarStart 0, ProBarEnd 100 and TotalLeng 250: the bar shows
                    ' 100 * 120 \ 250 = 48, then 96, then 100.
                    ProgressBarShow(ProBarStart + (ProBarEnd - ProBarStart) * (DataCount + CurDataLeng) \ TotalLeng)
                Else
                    ProgressBarShow(ProBarEnd)
                End If
            End If
            ' Functions 1, 5 and 6 always take a single exchange, whatever DataLeng is.
            If DataLeng <= TotalChars Or FunNum = 1 Or FunNum = 5 Or FunNum = 6 Then Exit While
            DataCount = DataCount + TotalChars
            DataLeng = DataLeng - TotalChars
            ' ByteNum is cleared so the next chunk's reply length is recomputed from its own
            ' CurDataLeng, and the next chunk gets its own three tries.
            ByteNum = 0
            ByteCout = 3
        End While

Err_Exit:
        ' The error flag always mirrors the returned value.
        If Not Finished Then
            ComData_Err = True
        Else
            ComData_Err = False
        End If

        Com_Hold = False
        Return Finished
    End Function

    ''' <summary>
    ''' A Windows Forms timer, so Tick runs on the UI thread only while messages are pumped; the
    ''' receive loop calls Application.DoEvents for this reason.
    ''' </summary>
    Public Shared WithEvents Tmr_Rxd As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Fires once per wait: disabling the timer here stops repeats, and the flag ends the receive
    ''' loop.
    ''' </summary>
    Public Shared Sub Tmr_Rxd_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tmr_Rxd.Tick
        Tmr_Rxd_Flag = True
        Tmr_Rxd.Enabled = False
    End Sub
#End Region

End Class
