' Holds the program's fixed display text as parallel string arrays with no methods. The suffix _C
' holds simplified Chinese, _TW traditional Chinese and _E English, and arrays that share a stem
' list the same options at the same positions, so one index gives the matching caption in every
' language. The info_Text enum names each message, and its members count up from zero in the same
' order as the 63 entries of info_Text_C and info_Text_E, so an enum value is also the index of
' its message in both arrays. Adding, removing or reordering an entry in one array of a set shifts
' every later entry, unless its partner array, and for messages the enum, change the same way.
Option Strict Off

''' <summary>
''' As a VB module, every field and the enum are single shared copies that any code in the project
''' can reach by name without qualifying it. Option Strict Off above allows implicit narrowing
''' conversions and late binding anywhere in this file.
''' </summary>
Module ParaSet

    ''' <summary>
    ''' No member has an explicit value, so the members run from 0 to 62 in declaration order. The
    ''' names are lookup keys, and the wording of the text can differ: 未连接 is 10, and its text is
    ''' "通讯故障" / "COM Err". 清除历史记录提示 (12) and 新建 (34) hold confirmation questions. 修改 (25) and
    ''' 的默认配置后再重新起动 (26) hold sentence fragments, not whole messages. Inserting a member anywhere
    ''' except at the end renumbers every member after it.
    ''' </summary>
    Public Enum info_Text
        通讯失败
        读取数据失败
        写入数据失败
        文件类型错误
        打开文件时出错
        提示
        警告
        错误
        读取配置完成
        模块配置写入完成
        未连接
        已连接
        清除历史记录提示
        字符不存在_请选用其它字符
        误差太大_不能写入
        警告报警
        停机报警
        跳闸报警
        关于
        同样的设置已经存在输入口
        确认将配置写入模块_非专业人员请勿操作
        清除历史记录失败
        清除历史记录成功
        读取配置数据错误
        初始化配置文件不存在_请与厂家联系
        修改
        的默认配置后再重新起动
        初始化错误
        保存
        文件保存成功
        文件不存在
        缺少字库文件_请与厂家联系
        保存历史记录成功
        没有要保存的内容
        新建
        密码输入不一致
        密码错误或无权操作
        跳闸不停机
        字库不正确_请与厂家联系
        确定要取消
        读历史记录成功
        读历史记录失败
        开停机事件
        停机报警事件
        跳闸停机报警
        网络检测失败
        跳闸不停机报警
        输入显示内容
        输入站点信息
        退出
        输入传感器名称
        是否打开此应用程序
        打印完毕
        打印发生错误
        用户自定标签中存在以下新的字符_您可以通过USB连接后写入_或者您选择其它字符代替
        输入维护报警显示字符串
        文件错误请与厂家联系
        该型号控制器的测试软件尚未上传
        网络连接超时
        请选择正确的控制器型号
        模块版本低不能写入
        通讯已连接是否读取配置
        文件保存失败
    End Enum

    ''' <summary>
    ''' Index 0 is one stop bit and index 1 is two, so the index plus one gives the stop-bit count.
    ''' StopBits and Week are the only sets with a _TW variant.
    ''' </summary>
    Public StopBits_C() As String = {"1个停止位", "2个停止位"}
    ''' <summary>
    ''' Holds the same two options in the same order as StopBits_C, with the measure word written in
    ''' traditional script.
    ''' </summary>
    Public StopBits_TW() As String = {"1個停止位", "2個停止位"}
    Public StopBits_E() As String = {"1 StopBits", "2 StopBits"}

    ''' <summary>
    ''' Three orderings of the two supplies: index 0 is mains then generator, 1 is generator then
    ''' mains, and 2 is mains on both sides. SystemSet_E follows the same order.
    ''' </summary>
    Public SystemSet_C() As String = {"市电-发电", "发电-市电", "市电-市电"}
    Public SystemSet_E() As String = {"Mains-Gens", "Gens-Mains", "Mains-Mains"}

    ''' <summary>
    ''' Index 0 is the three-stage option and index 1 is the two-stage option. The English array
    ''' matches.
    ''' </summary>
    Public BreakSet_C() As String = {"三段式", "二段式"}
    Public BreakSet_E() As String = {"Three-stage", "Two-stage"}
    ''' <summary>
    ''' A separate two-option set whose indexes have their own meaning, independent of BreakSet:
    ''' index 0 has one breaking position and index 1 has none.
    ''' </summary>
    Public BreakSet530_C() As String = {"一个分断位", "没分断位"}
    Public BreakSet530_E() As String = {"One Breaking", "No Breaking"}

    ''' <summary>
    ''' Uses the same wording as SystemSet520 but not the same positions. Single phase is index 1
    ''' here and index 2 there, so an index from one set cannot be read against the other.
    ''' </summary>
    Public ConnInput_C() As String = {"三相四线", "单相"}
    Public ConnInput_E() As String = {"3 Phase,4 Wire(3P4W)", "Single Phase,2 Wire(1P2W)"}

    ''' <summary>
    ''' Three wiring options, with two-phase three-wire placed at index 1 between the three-phase
    ''' and single-phase entries.
    ''' </summary>
    Public SystemSet520_C() As String = {"三相四线", "两相三线", "单相"}
    Public SystemSet520_E() As String = {"3 Phase,4 Wire(3P4W)", "2 Phase,3 Wire(2P3W)", "Single Phase,2 Wire(1P2W)"}

    ''' <summary>
    ''' Index 0 gives source A priority, 1 gives source B priority, and 2 gives neither. Input_C
    ''' entries 09 and 10 name the same A and B priorities as input functions.
    ''' </summary>
    Public ChangePri_C() As String = {"A电源切换优先", "B电源切换优先", "切换无优先"}
    Public ChangePri_E() As String = {"A Power Priority", "B Power Priority", "No Priority"}

    ''' <summary>
    ''' Each language array names both languages in its own script. The list text follows the
    ''' display language while index 0 stays Chinese and index 1 stays English.
    ''' </summary>
    Public Language_C() As String = {"简体中文", "英文"}
    Public Language_E() As String = {"Chinese", "English"}

    ''' <summary>
    ''' Index 0 is manual and 1 is auto, so a 0/1 flag where 1 means automatic picks its caption
    ''' directly.
    ''' </summary>
    Public AutoHand_C() As String = {"手动", "自动"}
    Public AutoHand_E() As String = {"Manual", "Auto"}

    ''' <summary>
    ''' Index 0 is off and 1 is on, so a 0/1 enable flag indexes the caption directly.
    ''' </summary>
    Public Enable_C() As String = {"不使能", "使能"}
    Public Enable_E() As String = {"Disenable", "Enable"}

    ''' <summary>
    ''' Sunday comes first at index 0, the same order as System.DayOfWeek. For example, Wednesday is
    ''' index 3 in every language.
    ''' </summary>
    Public Week_C() As String = {"星期日", "星期一", "星期二", "星期三", "星期四", "星期五", "星期六"}
    ''' <summary>
    ''' Uses the same text as Week_C, because these weekday names are written the same way in both
    ''' scripts.
    ''' </summary>
    Public Week_TW() As String = {"星期日", "星期一", "星期二", "星期三", "星期四", "星期五", "星期六"}
    Public Week_E() As String = {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"}

    ''' <summary>
    ''' 31 entries with day n at index n − 1; for example, the 21st is index 20. There is no entry
    ''' for day 0, and an index of 31 or more raises IndexOutOfRangeException.
    ''' </summary>
    Public Day_C() As String = {"1号", "2号", "3号", "4号", "5号", "6号", "7号", "8号", "9号", "10号", "11号", "12号", "13号", "14号", "15号", "16号", "17号", "18号", "19号", "20号", "21号", "22号", "23号", "24号", "25号", "26号", "27号", "28号", "29号", "30号", "31号"}
    ''' <summary>
    ''' Uses English ordinal suffixes, with 11th, 12th and 13th taking "th", and keeps the same
    ''' positions as Day_C.
    ''' </summary>
    Public Day_E() As String = {"1st", "2nd", "3rd", "4th", "5th", "6th", "7th", "8th", "9th", "10th", "11th", "12th", "13th", "14th", "15th", "16th", "17th", "18th", "19th", "20th", "21st", "22nd", "23rd", "24th", "25th", "26th", "27th", "28th", "29th", "30th", "31st"}

    ''' <summary>
    ''' 14 input functions where the two-digit prefix equals the array index; for example, "08 Trip
    ''' Alarm" is index 8. Reserved slots keep the numbering continuous. Replacing a Reserved entry
    ''' keeps every later prefix matching its position, and inserting an entry does not.
    ''' </summary>
    Public Input_E() As String = {"00 Not Used", _
                                "01 Reserved", _
                                "02 Test Off-Load", _
                                "03 Test On-Load", _
                                "04 Test Lamp", _
                                "05 Reserved", _
                                "06 Reserved", _
                                "07 Reserved", _
                                "08 Trip Alarm", _
                                "09 A Power Master Input", _
                                "10 B Power Master Input", _
                                "11 Reserved", _
                                "12 Reserved", _
                                "13 Reserved"}
    ''' <summary>
    ''' Chinese captions for the same 14 input functions, in the same positions as Input_E.
    ''' </summary>
    Public Input_C() As String = {"00 未使用", _
                                    "01 保留", _
                                    "02 不带载试机", _
                                    "03 带载试机", _
                                    "04 试灯输入", _
                                    "05 保留", _
                                    "06 保留", _
                                    "07 保留", _
                                    "08 开关脱扣输入", _
                                    "09 A电源切换优先输入", _
                                    "10 B电源切换优先输入", _
                                    "11 保留", _
                                    "12 保留", _
                                    "13 保留"}

    ''' <summary>
    ''' 32 output functions numbered 00 to 31, with each prefix equal to the index; for example, "18
    ''' 公共报警输出" (common alarm) sits at index 18. Reserved entries fill the gaps so later numbers
    ''' stay aligned.
    ''' </summary>
    Public Output_C() As String = {"00 未使用", _
                                    "01 严重故障", _
                                    "02 转换失败输出", _
                                    "03 一般警告输出", _
                                    "04 报警输出(延时)", _
                                    "05 A电源正常输出", _
                                    "06 A电源异常输出", _
                                    "07 B电源正常输出", _
                                    "08 B电源异常输出", _
                                    "09 保留", _
                                    "10 自动状态输出", _
                                    "11 手动状态输出", _
                                    "12 油机起动常开输出", _
                                    "13 油机起动常闭输出", _
                                    "14 A电源开关合闸输出", _
                                    "15 A电源开关分闸输出", _
                                    "16 B电源开关合闸输出", _
                                    "17 B电源开关分闸输出", _
                                    "18 公共报警输出", _
                                    "19 保留", _
                                    "20 A电源合闸状态输出", _
                                    "21 B电源合闸状态输出", _
                                    "22 保留", _
                                    "23 保留", _
                                    "24 强制分断状态输出", _
                                    "25 保留", _
                                    "26 保留", _
                                    "27 保留", _
                                    "28 A&B电源均异常输出", _
                                    "29 保留", _
                                    "30 保留", _
                                    "31 保留"}

    ''' <summary>
    ''' Mirrors Output_C position for position; for example, index 28 is the both-sources-abnormal
    ''' output in both languages. The two-digit prefixes are identical in both arrays.
    ''' </summary>
    Public Output_E() As String = {"00 Not Used", _
                                       "01 Critical Failure", _
                                       "02 Fail of Transfer", _
                                       "03 Warning Alarm Output", _
                                       "04 Alarm Output(Delay)", _
                                       "05 A Power Volts Normal", _
                                       "06 A Power Volts Abnormal", _
                                       "07 B Power Volts Normal", _
                                       "08 B Power Volts Abnormal", _
                                       "09 Reserverd", _
                                       "10 Auto Status Output", _
                                       "11 Manual Status Output", _
                                       "12 Gens Start Output(N/O)", _
                                       "13 Gens Start Output(N/C)", _
                                       "14 A Power Close Output", _
                                       "15 A Power Open Output", _
                                       "16 B Power Close Output", _
                                       "17 B Power Open Output", _
                                       "18 Common Alarm Output", _
                                       "19 Reserverd", _
                                       "20 A Power Close Status Output", _
                                       "21 B Power Close Status Output", _
                                       "22 Reserverd", _
                                       "23 Reserverd", _
                                       "24 Forced Open Status Output", _
                                       "25 Reserverd", _
                                       "26 Reserverd", _
                                       "27 Reserverd", _
                                       "28 A&B Power Volts Abnormal", _
                                       "29 Reserverd", _
                                       "30 Reserverd", _
                                       "31 Reserverd"}

    ''' <summary>
    ''' Position must equal the info_Text value. For example, info_Text.文件保存失败 is 62, and index 62
    ''' here is "文件保存失败". Entry 12 joins two lines with vbCrLf so the confirmation shows on two
    ''' rows.
    ''' </summary>
    Public info_Text_C() As String = {"通讯失败!", _
                                "读取数据失败!", _
                                "写入数据失败!", _
                                "文件类型错误!", _
                                "打开文件时出错!", _
                                "提示", _
                                "警告", _
                                "错误", _
                                "读取配置完成!", _
                                "模块配置写入完成!", _
                                "通讯故障", _
                                "已连接", _
                                "此次操作将会从模块中彻底删除所" & vbCrLf & "有的事件日志,你确信这样做吗?", _
                                "字符不存在,请选用其它字符!", _
                                "误差太大,不能写入!", _
                                " 警 告 报 警 ", _
                                " 停 机 报 警 ", _
                                " 跳 闸 报 警 ", _
                                "关于", _
                                "同样的设置已经存在输入口", _
                                "确认将配置写入模块?非专业人员请勿操作!", _
                                "清除历史记录失败", _
                                "清除历史记录成功", _
                                "读取配置数据错误", _
                                "初始化配置文件不存在,请与厂家联系!", _
                                "修改", _
                                "的默认配置后再重新起动!", _
                                "初始化错误", _
                                "保存", _
                                "文件保存成功!", _
                                "文件不存在", _
                                "缺少字库文件,请与厂家联系!", _
                                "保存历史记录成功", _
                                "没有要保存的内容", _
                                "此次操作将新建模块,你确信这样做吗?", _
                                "密码输入不一致!", _
                                "密码错误或无权操作!", _
                                "跳闸不停机", _
                                "字库不正确,请与厂家联系!", _
                                "确定要取消?", _
                                "读历史记录成功", _
                                "读历史记录失败", _
                                "开停机事件", _
                                "停机报警", _
                                "跳闸停机报警", _
                                "网络检测失败!", _
                                "跳闸不停机报警", _
                                "输入显示内容,如：温度高警告", _
                                "输入站点信息,如：北城区2号机组.", _
                                "你确信退出吗?", _
                                "输入传感器名称,如：温度传感器2", _
                                "已经打开此程序!", _
                                "打印完毕!", _
                                "打印发生错误!", _
                                "用户自定标签中存在以下新的字符,您可以通过USB连接后写入，或者您选择其它字符代替", _
                                "输入显示内容,如：维护时间到", _
                                "文件错误,请与厂家联系", _
                                "该型号控制器的测试软件尚未上传,请通知厂商添加!", _
                                "网络连接超时!", _
                                "请选择正确的控制器型号", _
                                "模块版本低,不能写入!", _
                                "通讯已连接，是否读取配置?", _
                                "文件保存失败"}
    ''' <summary>
    ''' The same 63 positions as info_Text_C; for example, index 21 "Clear eventLog failure!" pairs
    ''' with 清除历史记录失败 = 21. Line breaks made with vbCrLf fall in different places than in the
    ''' Chinese text: entry 12 spans three lines here and two lines there.
    ''' </summary>
    Public info_Text_E() As String = {"COM Failure!", _
                                "Read data failure!", _
                                "The download data failure!", _
                                "Document type mistake!", _
                                "Can't open file!", _
                                "Info", _
                                "Warn", _
                                "Error", _
                                "The data reads to complete!", _
                                "The data writes in to complete!", _
                                "COM Err", _
                                "COM OK", _
                                "This time operation will from delete all " & vbCrLf & "clearance logs thoroughly in the module, " & vbCrLf & "do you make sure to do like this?", _
                                "Character does not exist, please choose other characters!", _
                                "The error is too big so it can not write!", _
                                " WARNING ", _
                                " SHUTDOWN ", _
                                " ELRCTRICAL TRIP ", _
                                "About", _
                                "The options of the same hases already exist to input.", _
                                "You make sure config to write in the module? " & vbCrLf & "The not professional personnel pleases not the operation!", _
                                "Clear eventLog failure!", _
                                    "Clear eventLog complete!", _
                                    "Read config data failure!", _
                                    "The config docunment doesn't exist,please contact the manufacturer!", _
                                    "After Modify", _
                                    "Default config restart!", _
                                    "Initialize err", _
                                    "Save", _
                                    "Save complete!", _
                                    "The document doesn't exist", _
                                    "The GB document doesn't exist,please contact the manufacturer!", _
                                    "Save eventLog complete", _
                                    "Nothing to save!", _
                                    "This operation will make new module,do you make sure to do like this?", _
                                "Two input anticoincidence!", _
                                    "The password err or no power to operate!", _
                                    "Trip not Stop", _
                                    "The fonts err,please contact the manufacturer!", _
                                    "Are you make sure to cancel?", _
                                    "Read event log complete!", _
                                    "Read event log failure!", _
                                    "Start Stop", _
                                    "Shutdowm Alarm", _
                                    "Electrical trip alarm", _
                                    "Network detect is failed!", _
                                    " ELRCTRICAL TRIP NOT SHUTDOWN", _
                                    "Input display string as:High Tempreture Warn.", _
                                    "Input description as:North Urban Area Generator Set Two.", _
                                    "Do you make sure to exit?", _
                                    "Input config sensor name as:Tempreture2.", _
                                    "A previous instance of this application is already opened!", _
                                    "Print Success!", _
                                    "Print Error!", _
                                    "User defined labels of the following new characters, you can write " & vbCrLf & "through USB connection, or you choose another character instead of.", _
                                    "Input display string as:Maintenance Time.", _
                                    "File error,please contact the manufacturer", _
                                    "The module's test software has not been upload yet.", _
                                    "Network Timeout", _
                                    "Please select the suitable model", _
                                    "It can't be wirtten because of the low module version.", _
                                    "Communication has been connected." & vbCrLf & "Read the configuration or not?", _
                                    "Save failure" _
                                    }

    '520控制器自动转换状态对应的信息
    Public ATSAction_C() As String = {"一路正在合闸", _
                                         "一路正在分闸", _
                                         "二路正在合闸", _
                                         "二路正在分闸", _
                                         "转换延时", _
                                         "一路强制合闸", _
                                         "一路强制分闸", _
                                         "二路强制合闸", _
                                         "二路强制分闸", _
                                         "一路强制合闸(报警后)", _
                                         "二路强制合闸(报警后)"}
    ''' <summary>
    ''' 11 entries aligned with ATSAction_C, where 1# and 2# stand for the first and second supply.
    ''' Indexes 0 to 3 close and open each supply in turn, 4 is the transfer delay, 5 to 8 are the
    ''' forced actions, and 9 and 10 are forced closing after an alarm.
    ''' </summary>
    Public ATSAction_E() As String = {"1# Closing", _
                                    "1# Opening", _
                                    "2# Closing", _
                                    "2# Opening", _
                                    "Transfer Delay", _
                                    "1# Close Compulsorily", _
                                    "1# Open Compulsorily", _
                                    "2# Close Compulsorily", _
                                    "2# Open Compulsorily", _
                                    "1# Close Compulsorily(Alarm)", _
                                    "2# Close Compulsorily(Alarm)"}

    '520控制器自动转换状态对应的信息
    Public State1_C() As String = {"一路正常", _
                                    "一路正常延时", _
                                    "一路异常", _
                                    "一路异常延时"}
    ''' <summary>
    ''' Four states of the first supply in a fixed order: 0 normal, 1 normal with delay running, 2
    ''' abnormal, 3 abnormal with delay running.
    ''' </summary>
    Public State1_E() As String = {"1# Normal", _
                                    "1# Normal Delay", _
                                    "1# Abnormal", _
                                    "1# Abnormal Delay"}
    ''' <summary>
    ''' The same four states in the same order as State1, for the second supply, so a state index
    ''' reads the same way in either set.
    ''' </summary>
    Public State2_C() As String = {"二路正常", _
                                    "二路正常延时", _
                                    "二路异常", _
                                    "二路异常延时"}
    ''' <summary>
    ''' English text for the second supply's four states, in the same order as State2_C.
    ''' </summary>
    Public State2_E() As String = {"2# Normal", _
                                    "2# Normal Delay", _
                                    "2# Abnormal", _
                                    "2# Abnormal Delay"}
    ''' <summary>
    ''' 24 outputs numbered 00 to 23, with each prefix equal to the index. This numbering is
    ''' separate from Output_C, so the same index names a different function: index 10 is
    ''' first-supply close here, but auto status in Output_C.
    ''' </summary>
    Public Output530_C() As String = {"00 未使用", _
                                   "01 一路电压正常输出", _
                                   "02 一路电压异常输出", _
                                   "03 二路电压正常输出", _
                                   "04 二路电压异常输出", _
                                   "05 一路二路电压均异常输出", _
                                   "06 自动状态输出", _
                                   "07 手动状态输出", _
                                   "08 发电机开机常开输出", _
                                   "09 发电机开机常闭输出", _
                                   "10 一路开关合闸输出", _
                                   "11 开关分闸输出", _
                                   "12 二路开关合闸输出", _
                                   "13 保留", _
                                   "14 保留", _
                                   "15 保留", _
                                   "16 一路合闸状态输出", _
                                   "17 二路合闸状态输出", _
                                   "18 保留", _
                                   "19 保留", _
                                   "20 ATS电源A相", _
                                   "21 ATS电源B相", _
                                   "22 ATS电源C相", _
                                   "23 ATS电源N相"}
    ''' <summary>
    ''' Mirrors Output530_C position for position. Indexes 20 to 23 name the A, B, C and N phases of
    ''' the ATS supply.
    ''' </summary>
    Public Output530_E() As String = {"00 Not Used", _
                                       "01 1# Volts Normal", _
                                       "02 1# Volts Abnormal", _
                                       "03 2# Volts Normal", _
                                       "04 2# Volts Abnormal", _
                                       "05 1# & 2# Volts Abnormal", _
                                       "06 Auto Status Output", _
                                       "07 Manual Status Output", _
                                       "08 Gens Start Output(N/O)", _
                                       "09 Gens Start Output(N/C)", _
                                       "10 1# Close Output", _
                                       "11 Open Output", _
                                       "12 2# Close Output", _
                                       "13 Reserved", _
                                       "14 Reserved", _
                                       "15 Reserved", _
                                       "16 1# Close Status Output", _
                                       "17 2# Close Status Output", _
                                       "18 Reserved", _
                                       "19 Reserved", _
                                       "20 ATS Power A Phase", _
                                       "21 ATS Power B Phase", _
                                       "22 ATS Power C Phase", _
                                       "23 ATS Power N Phase"}

End Module
