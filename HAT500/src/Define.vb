''' <summary>
''' Holds the program's shared state as module fields: configuration and live-data buffers, the two
''' NorleNix.Common connection objects, the alarm and parameter name tables, and the offsets that
''' lay out the 520 configuration. Initial_Value fills these tables. AlarmName builds the alarm name
''' list. Fun_Name_init and IndataConfig_Init build a matching 55-slot label array and default
''' array, and the two 520 routines build matching arrays of Config_Count slots placed by the PY_
''' offsets. Each routine re-dimensions its array, so the last call decides its size, and labels and
''' defaults must come from the same pair.
''' </summary>
Module Define
    ''' <summary>
    ''' These arrays have no bounds, so each stays Nothing until a ReDim. InitConfig is sized and
    ''' filled by IndataConfig_Init (55 slots) or by IndataConfig_Init520 (Config_Count slots).
    ''' ReDim without Preserve throws away the old contents, so whichever of the two runs last
    ''' decides the layout.
    ''' </summary>
    Public InitConfig(), InitFunConfig(), IndataConfig(), indataFunConfig(), ModConfig(), ModFunConfig() As UInt16 '下载信息
    '初始化大设定，后面依次是小设定、初始数据、小数据、相关
    Public RealTimeData() As UInt16 '实时数据传递
    Public BitData() As UInt16 '更新计数器
    Public ContrInfo() As UInt16 '历史记录，前面是最近忽录，后面是一共多少
    ''' <summary>
    ''' CurrentContr starts as Nothing and must be assigned before use, while CurrentMonitorContr is
    ''' created when the module initializes. Because both are WithEvents fields, any handler bound
    ''' to them with Handles moves to the new object whenever the field is reassigned.
    ''' </summary>
    Public WithEvents CurrentContr As NorleNix.Common 'Edit
    Public WithEvents CurrentMonitorContr As New NorleNix.Common 'Monitor

    Public ReadWriteFlag As Boolean '读写标志位
    Public NOTWriteData As Boolean = False

    '计量
    'WriterOil/Eleminstruc.vb/HisData使用
    Public InData(), ModInfo() As UInt16  '500 存储位移，

    Public BCDYear, BCDMonth, BCDDay, BCDHour, BCDMinute, BCDSecond, BCDWeek As String
    ''' <summary>
    ''' The members take implicit Byte values 0 to 5 in declaration order. The last one, 总数,
    ''' therefore equals the number of members before it.
    ''' </summary>
    Public Enum Action As Byte

        报警停机
        跳闸停机
        不停机
        警告
        指示
        总数

    End Enum

    ''' <summary>
    ''' The Initial_Value routines allocate and fill GetName and GetActionName; the other arrays on
    ''' this line start as Nothing.
    ''' </summary>
    Public EventLog(,) As String, GetName(), GetFunName(), GetActionName(), GetValue() As String
    Public ZJDataTime(), JZSJData(), JZDataBuf() As UInt16
    Public Const HAT560_PY1 As Integer = 51
    Public Const HAT560_PY2 As Integer = 55
    Public KeyName As String = "" '远程上传变量

    Public RemoteContorlFlag As Byte = 1 '远程合分闸标志：0--合闸；1--分闸
    Public CancelFlag As Byte = 1    '取消报警声音标志：1-有报警记录，0--无报警记录
    Public ActionType() As String
    Public ControlTypeFlag As Boolean = False '串口，网口
    Public ReturnFlag As Boolean 'EVENT控件调用
    '===================================
    '520定值相关
    '定义 索引
    Public ConfigIndex As Byte '索引值
    Public Cycle_Select As Byte '循环模式
    Public Onload_Select As Byte '带载模式
    Public Week_Num As Byte '周标识
    Public Day_Num As Byte '日标识
    ''' <summary>
    ''' Each offset builds on the one before it, and module field initializers run in declaration
    ''' order. The results are PY_System = 12, PY_Input = 35, PY_Output = 35 (the input section has
    ''' zero width), PY_Module = 37 and Config_Count = 41. The values are computed once, so
    ''' reassigning an earlier offset at run time does not move the later ones, and changing a
    ''' section's width here shifts every section after it.
    ''' </summary>
    Public PY_Timers As UInt16 = 0 '局部偏移量
    Public PY_System As UInt16 = PY_Timers + 12
    Public PY_Input As UInt16 = PY_System + 23
    Public PY_Output As UInt16 = PY_Input + 0
    Public PY_Module As UInt16 = PY_Output + 2
    Public Config_Count As UInt16 = PY_Module + 4
    Public Return_FunNum As UInt16 '返回功能号
    Public FirstConnect As Boolean '首次登陆标识
    '彩屏操作相关定义
    Public PicData(7, 131) As Byte '底层第三行32，上面8行32
    Public AddrPic As UInt32 = &H803F000
End Module

''' <summary>
''' Fills the shared tables in Define. The label routines read NorleNix.Common.InitValue(1) at call
''' time, so they must be called again after the language value changes for the labels to follow.
''' </summary>
Module Initial_Value
    ''' <summary>
    ''' Reallocates GetActionName as 64 slots (0 to 63) and fills indexes 0 to 47 in three blocks of
    ''' 16. Any earlier contents are discarded.
    ''' </summary>
    Public Sub AlarmName()

        Dim i As Integer = 0

        ReDim GetActionName(63)

        GetActionName(0) = "A电源开关状态"
        GetActionName(1) = "A电源正常"
        GetActionName(2) = "B电源开关状态"
        GetActionName(3) = "B电源正常"
        GetActionName(4) = "自动/手动"
        GetActionName(5) = "一路切换优先"
        GetActionName(6) = "二路切换优先"
        GetActionName(7) = "发电机开机输出状态"
        GetActionName(8) = "严重故障"
        GetActionName(9) = "开关脱扣报警"
        GetActionName(10) = "保留"
        GetActionName(11) = "A电源合闸失败"
        GetActionName(12) = "B电源合闸失败"
        GetActionName(13) = "A电源分闸失败"
        GetActionName(14) = "B电源分闸失败"
        GetActionName(15) = "开关转换失败"
        ' The next block is written as i plus an offset, so changing i moves the whole block. With
        ' i = 16, it covers indexes 16 to 31; for example, index 21 is "B电源电压过低".
        i = 16
        GetActionName(i + 0) = "一般警告"
        GetActionName(i + 1) = "A电源电压过高"
        GetActionName(i + 2) = "A电源电压过低"
        GetActionName(i + 3) = "A电源缺相"
        GetActionName(i + 4) = "B电源电压过高"
        GetActionName(i + 5) = "B电源电压过低"
        GetActionName(i + 6) = "B电源缺相"
        GetActionName(i + 7) = "保留"
        GetActionName(i + 8) = "A电源过频"
        GetActionName(i + 9) = "A电源欠频"
        GetActionName(i + 10) = "B电源过频"
        GetActionName(i + 11) = "B电源欠频"
        GetActionName(i + 12) = "公共报警"
        GetActionName(i + 13) = "延时报警输出"
        GetActionName(i + 14) = "可编程输入口1状态"
        GetActionName(i + 15) = "A电源电压异常"

        ' i becomes 32, so this block fills indexes 32 to 47. Slots 48 to 63 are allocated but
        ' left Nothing.
        i = i + 16
        GetActionName(i + 0) = "B电源电压异常"
        GetActionName(i + 1) = "A电源发电机开机"
        GetActionName(i + 2) = "B电源发电机开机"
        GetActionName(i + 3) = "A电源逆相序"
        GetActionName(i + 4) = "B电源逆相序"
        GetActionName(i + 5) = "可编程输出1状态"
        GetActionName(i + 6) = "可编程输出2状态"
        GetActionName(i + 7) = "保留"
        GetActionName(i + 8) = "保留"
        GetActionName(i + 9) = "可编程输入口2状态"
        GetActionName(i + 10) = "可编程输入口3状态"
        GetActionName(i + 11) = "可编程输入口4状态"
        GetActionName(i + 12) = "可编程输出口3状态"
        GetActionName(i + 13) = "可编程输出口4状态"
        GetActionName(i + 14) = "可编程输出口5状态"
        GetActionName(i + 15) = "远程开机输入"

    End Sub

    Public Sub Fun_Name_init()

        Dim i As Integer = 0


        ' Uses 55 slots (0 to 54), the same size IndataConfig_Init gives InitConfig. GetName(k) is
        ' the label for InitConfig(k).
        ReDim GetName(54)

        ' A value of 0 selects the Chinese labels and any other value selects English. Both
        ' branches write every index from 0 to 54, so the array has no gaps whichever language is
        ' chosen.
        Select Case NorleNix.Common.InitValue(1)

            Case 0
                GetName(0) = "A电源正常延时时间(秒)"
                GetName(1) = "A电源异常延时时间(秒)"
                GetName(2) = "B电源正常延时时间(秒)"
                GetName(3) = "B电源异常延时时间(秒)"
                GetName(4) = "合闸延时(秒)"
                GetName(5) = "分闸延时(秒)"
                GetName(6) = "开关转换间隔(秒)"
                GetName(7) = "过转换延时(秒)"

                GetName(8) = "再扣合闸延时(秒)"
                GetName(9) = "再扣分闸延时(秒)"
                GetName(10) = "油机开机延时时间(秒)"
                GetName(11) = "油机停止延时时间(秒)"
                GetName(12) = "循环运行时间(分)"
                GetName(13) = "循环停机时间(分)"
                GetName(14) = "发电机故障鉴别时间(秒)"
                GetName(15) = "额定电压"

                GetName(16) = "电压过高阈值(%)"
                GetName(17) = "电压过高返回值(%)"
                GetName(18) = "电压过低阈值(%)"
                GetName(19) = "电压过低返回值(%)"
                GetName(20) = "过频阈值(%)"
                GetName(21) = "过频返回值(%)"
                GetName(22) = "欠频阈值(%)"
                GetName(23) = "欠频返回值(%)"


                GetName(24) = "保留2"
                GetName(25) = "保留3"
                GetName(26) = "保留4"
                GetName(27) = "保留5"
                GetName(28) = "模块地址"
                GetName(29) = "口令设置"
                GetName(30) = "系统类型设置"
                GetName(31) = "开关类型"
                GetName(32) = "接线输入设置"
                GetName(33) = "切换优先级设置"
                GetName(34) = "输出口设置"
                GetName(35) = "输出口2设置"
                GetName(36) = "输出口3设置"
                GetName(37) = "输出口4设置"

                GetName(38) = "输出口5设置"
                GetName(39) = "可编程输入口设置"
                GetName(40) = "可编程输入口2设置"
                GetName(41) = "可编程输入口3设置"
                GetName(42) = "可编程输入口4设置"
                GetName(43) = "保留6"
                GetName(44) = "保留7"
                GetName(45) = "保留8"

                GetName(46) = "保留9"
                GetName(47) = "保留10"
                GetName(48) = "保留11"
                GetName(49) = "保留12"
                GetName(50) = "保留13"
                ' Starting at 51, the last four labels land on 51 to 54. Index 54 is the upper
                ' bound set by the ReDim above.
                i = 51
                GetName(i + 0) = "语言设置"
                GetName(i + 1) = "功能设置"
                GetName(i + 2) = "手动自动模式设置"
                GetName(i + 3) = "停止位"

            Case Else
                GetName(0) = "A Power Normal Delay(s)"
                GetName(1) = "A Power Abnormal Delay(s)"
                GetName(2) = "B Power Normal Delay(s)"
                GetName(3) = "B Power Abnormal Delay(s)"
                GetName(4) = "Close Delay(s)"
                GetName(5) = "Open Delay(s)"
                GetName(6) = "Transfer Interval(s)"
                GetName(7) = "Transfer Delay Expired(s)"

                GetName(8) = "Again Close Delay(s)"
                GetName(9) = "Again Open Delay(s)"
                GetName(10) = "Gen Start Delay(s)"
                GetName(11) = "Gen Stop Delay(s)"
                GetName(12) = "Cycle Running Time(min)"
                GetName(13) = "Cycle Stop Time(min)"
                GetName(14) = "Gen Alarm Delay(s)"
                GetName(15) = "Rated Voltage"

                GetName(16) = "Voltage High Set Value(%)"
                GetName(17) = "Voltage High Return Value(%)"
                GetName(18) = "Voltage Low Set Value(%)"
                GetName(19) = "Voltage Low Return(%)"
                GetName(20) = "Frequency High Set Value(%)"
                GetName(21) = "Frequency High Return Value(%)"
                GetName(22) = "Frequency Low Set Value(%)"
                GetName(23) = "Frequency Low Return(%)"

                GetName(24) = "Reserved2"
                GetName(25) = "Reserved3"
                GetName(26) = "Reserved4"
                GetName(27) = "Reserved5"
                GetName(28) = "Module Address"
                GetName(29) = "Password"
                GetName(30) = "System Type"
                GetName(31) = "Switch Type"

                GetName(32) = "AC System"
                GetName(33) = "Priority"
                GetName(34) = "Output"
                GetName(35) = "Output 2"
                GetName(36) = "Output 3"
                GetName(37) = "Output 4"
                GetName(38) = "Output 5"
                GetName(39) = "Input"

                GetName(40) = "Input 2"
                GetName(41) = "Input 3"
                GetName(42) = "Input 4"
                GetName(43) = "Reserved6"
                GetName(44) = "Reserved7"
                GetName(45) = "Reserved8"
                GetName(46) = "Reserved9"
                GetName(47) = "Reserved10"

                GetName(48) = "Reserved11"
                GetName(49) = "Reserved12"
                GetName(50) = "Reserved13"
                i = 51
                GetName(i + 0) = "Language"
                GetName(i + 1) = "Function"
                GetName(i + 2) = "Manual/Auto"
                GetName(i + 3) = "StopBit"

        End Select

    End Sub

    ''' <summary>
    ''' Reallocates InitConfig as 55 slots and fills each one with a default value, at the same
    ''' index as its label in Fun_Name_init. For example, index 15 (rated voltage) gets 230, and
    ''' indexes 12 and 13, the cycle run and stop times labeled in minutes, both get 720. The local
    ''' i is used only for the last four slots.
    ''' </summary>
    Public Sub IndataConfig_Init()
        Dim i As Integer = 0
        ReDim InitConfig(54)
        InitConfig(0) = 10
        InitConfig(1) = 5
        InitConfig(2) = 10
        InitConfig(3) = 5
        InitConfig(4) = 2
        InitConfig(5) = 2
        InitConfig(6) = 1
        InitConfig(7) = 0

        InitConfig(8) = 10
        InitConfig(9) = 10
        InitConfig(10) = 1
        InitConfig(11) = 5
        InitConfig(12) = 720
        InitConfig(13) = 720
        InitConfig(14) = 60
        InitConfig(15) = 230

        InitConfig(16) = 120
        InitConfig(17) = 115
        InitConfig(18) = 80
        InitConfig(19) = 85
        InitConfig(20) = 550
        InitConfig(21) = 520
        InitConfig(22) = 450
        InitConfig(23) = 480

        InitConfig(24) = 500
        InitConfig(25) = 500
        InitConfig(26) = 120
        InitConfig(27) = 1296
        InitConfig(28) = 1
        InitConfig(29) = 0
        InitConfig(30) = 2
        InitConfig(31) = 0

        InitConfig(32) = 0
        InitConfig(33) = 0
        InitConfig(34) = 18 '输出口设置
        InitConfig(35) = 0
        InitConfig(36) = 0
        InitConfig(37) = 0
        InitConfig(38) = 0
        InitConfig(39) = 0

        InitConfig(40) = 0
        InitConfig(41) = 0
        InitConfig(42) = 0 '可编程输入口4设置
        '=======================
        InitConfig(43) = &H8000
        InitConfig(44) = &H8000
        InitConfig(45) = &H8000
        InitConfig(46) = &H8000
        InitConfig(47) = &H8000
        InitConfig(48) = &H8000
        InitConfig(49) = &H8000
        InitConfig(50) = &H8000




        '=================================
        i = 51
        InitConfig(i + 0) = 0    '语言
        ' 65535 is the largest UInt16 value, with all 16 bits set.
        InitConfig(i + 1) = 65535
        InitConfig(i + 2) = 0   '手动/自动
        InitConfig(i + 3) = 2   '停止位


    End Sub
    '520相关
    Public Sub IndataConfig_Init520()
        ' Reallocates InitConfig to Config_Count slots: 41, indexes 0 to 40. This replaces any
        ' 55-slot layout from IndataConfig_Init. Every index below comes from the PY_ offsets, and
        ' the highest one, PY_Module + 3, is 40, the last slot.
        ReDim InitConfig(Config_Count - 1)

        ' Indexes 0 to 11 form the timer section at PY_Timers = 0. Fun_Name_init520 labels them
        ' with the delay names, and 8 to 11 as reserved.
        InitConfig(0) = 5
        InitConfig(1) = 5
        InitConfig(2) = 1
        InitConfig(3) = 90
        InitConfig(4) = 5
        InitConfig(5) = 5
        InitConfig(6) = 0
        InitConfig(7) = 1

        InitConfig(8) = 0
        InitConfig(9) = 0
        InitConfig(10) = 0
        InitConfig(11) = 0

        ' The system section runs from index 12 to 34. After the supply-system, rated-voltage and
        ' rated-frequency entries, the labels repeat a pattern of enable, threshold, return value
        ' and delay for over-voltage, under-voltage, over-frequency and under-frequency. For
        ' example, PY_System + 4 is index 16, the over-voltage threshold in percent, with a
        ' default of 115.
        InitConfig(Define.PY_System + 0) = 0
        InitConfig(Define.PY_System + 1) = 230
        InitConfig(Define.PY_System + 2) = 500
        InitConfig(Define.PY_System + 3) = 1
        InitConfig(Define.PY_System + 4) = 115
        InitConfig(Define.PY_System + 5) = 113
        InitConfig(Define.PY_System + 6) = 3
        InitConfig(Define.PY_System + 7) = 1
        InitConfig(Define.PY_System + 8) = 75
        InitConfig(Define.PY_System + 9) = 77
        InitConfig(Define.PY_System + 10) = 3
        InitConfig(Define.PY_System + 11) = 0
        InitConfig(Define.PY_System + 12) = 110
        InitConfig(Define.PY_System + 13) = 104
        InitConfig(Define.PY_System + 14) = 3
        InitConfig(Define.PY_System + 15) = 0
        InitConfig(Define.PY_System + 16) = 90
        InitConfig(Define.PY_System + 17) = 96
        InitConfig(Define.PY_System + 18) = 3
        InitConfig(Define.PY_System + 19) = 1
        InitConfig(Define.PY_System + 20) = 0
        InitConfig(Define.PY_System + 21) = 0
        InitConfig(Define.PY_System + 22) = 0

        ' PY_Output is 35, directly after PY_System + 22 = 34, because the input section between
        ' them has no entries. The two output defaults go to indexes 35 and 36.
        InitConfig(Define.PY_Output + 0) = 20
        InitConfig(Define.PY_Output + 1) = 23

        ' PY_Module is 37, so these four defaults fill indexes 37 to 40. They are the priority,
        ' module address, auto/manual and neutral-position settings, according to
        ' Fun_Name_init520.
        InitConfig(Define.PY_Module + 0) = 0
        InitConfig(Define.PY_Module + 1) = 1
        InitConfig(Define.PY_Module + 2) = 0
        InitConfig(Define.PY_Module + 3) = 0
    End Sub
    '520相关
    Public Sub Fun_Name_init520()

        ' Sized to match InitConfig after IndataConfig_Init520, so that GetName(k) labels
        ' InitConfig(k) in the 520 layout.
        ReDim GetName(Config_Count - 1)

        ' This uses the same language switch as Fun_Name_init: 0 for Chinese, anything else for
        ' English. Both branches place labels through the PY_ offsets, so the labels move with the
        ' offsets.
        Select Case NorleNix.Common.InitValue(1)

            Case 0
                GetName(0) = "一路电压异常延时时间(秒)"
                GetName(1) = "二路电压异常延时时间(秒)"
                GetName(2) = "发电机组开机延时(秒)"
                GetName(3) = "发电机组停机延时(秒)"
                GetName(4) = "合闸延时(秒)"
                GetName(5) = "分闸延时"
                GetName(6) = "过转换延时(秒)"
                GetName(7) = "开关转换间隔"

                GetName(8) = "保留"
                GetName(9) = "保留"
                GetName(10) = "保留"
                GetName(11) = "保留"

                GetName(Define.PY_System + 0) = "供电系统"
                GetName(Define.PY_System + 1) = "额定电压"
                GetName(Define.PY_System + 2) = "额定频率"
                GetName(Define.PY_System + 3) = "过压使能"

                GetName(Define.PY_System + 4) = "电压过高阈值(%)"
                GetName(Define.PY_System + 5) = "电压过高返回值(%)"
                GetName(Define.PY_System + 6) = "过压延时值(s)"
                GetName(Define.PY_System + 7) = "保留7"

                GetName(Define.PY_System + 8) = "电压过低阈值(%)"
                GetName(Define.PY_System + 9) = "电压过低返回值(%)"
                GetName(Define.PY_System + 10) = "欠压延时值(s)"
                GetName(Define.PY_System + 11) = "过频使能"

                GetName(Define.PY_System + 12) = "过频阈值(%)"
                GetName(Define.PY_System + 13) = "过频返回值(%)"
                GetName(Define.PY_System + 14) = "过频延时值(s)"
                GetName(Define.PY_System + 15) = "欠频使能"

                GetName(Define.PY_System + 16) = "欠频阈值(%)"
                GetName(Define.PY_System + 17) = "欠频返回值(%)"
                GetName(Define.PY_System + 18) = "欠频延时值(s)"
                GetName(Define.PY_System + 19) = "缺相监测使能"

                GetName(Define.PY_System + 20) = "逆相序监测使能"
                GetName(Define.PY_Output + 0) = "输出口1设置"
                GetName(Define.PY_Output + 1) = "输出口2设置"
                GetName(Define.PY_Module + 0) = "切换优先级设置"

                GetName(Define.PY_Module + 1) = "模块地址"
                GetName(Define.PY_Module + 2) = "自动_手动"
                GetName(Define.PY_Module + 3) = "分断位设置"
            Case Else
                GetName(0) = "1# Volts Abnormal Delay(s)"
                GetName(1) = "2# Volts Abnormal Delay(s)"
                GetName(2) = "Gen Start Delay(s)"
                GetName(3) = "Gen stop Delay(s)"
                GetName(4) = "Close Delay(s)"
                GetName(5) = "Open Delay"
                GetName(6) = "Transfer Delay Expired(s)"
                GetName(7) = "Transfer Interval"

                GetName(8) = "Reserved"
                GetName(9) = "Reserved"
                GetName(10) = "Reserved"
                GetName(11) = "Reserved"
                GetName(Define.PY_System + 0) = "AC System"
                GetName(Define.PY_System + 1) = "Rated Voltage"
                GetName(Define.PY_System + 2) = "Rated Frequency"
                GetName(Define.PY_System + 3) = "Over Voltage Enable"

                ' The English labels repeat "Set Value(%)", "Return(%)" and "Delay(s)" for each
                ' monitored quantity. Only their position after the preceding enable entry tells
                ' them apart, so keep each group in order.
                GetName(Define.PY_System + 4) = "Set Value(%)"
                GetName(Define.PY_System + 5) = "Return(%)"
                GetName(Define.PY_System + 6) = "Delay(s)"

                GetName(Define.PY_System + 8) = "Set Value(%)"
                GetName(Define.PY_System + 9) = "Return(%)"
                GetName(Define.PY_System + 10) = "Delay(s)"

                GetName(Define.PY_System + 11) = "Over Frequency Enable"
                GetName(Define.PY_System + 12) = "Set Value(%)"
                GetName(Define.PY_System + 13) = "Return(%)"
                GetName(Define.PY_System + 14) = "Delay(s)"

                GetName(Define.PY_System + 15) = "Under Frequency Enable"
                GetName(Define.PY_System + 16) = "Set Value(%)"
                GetName(Define.PY_System + 17) = "Return(%)"
                GetName(Define.PY_System + 18) = "Delay(s)"

                GetName(Define.PY_System + 19) = "Loss of Phase"
                GetName(Define.PY_System + 20) = "Phase Sequence Wrong"
                GetName(Define.PY_Output + 0) = "Output 1"
                GetName(Define.PY_Output + 1) = "Output 2"
                GetName(Define.PY_Module + 0) = "Priority"
                GetName(Define.PY_Module + 1) = "Module Address"
                GetName(Define.PY_Module + 2) = "Auto/Hand"
                GetName(Define.PY_Module + 3) = "Neutral Position"

        End Select

    End Sub
End Module
