''' <summary>
''' Declares a second register map whose block bases are UInt32 constants, with enums that number
''' the items in each block from zero. As in Mod_ComProtocol, an item's address is a base plus an
''' enum member, and 总数 gives the block length. For example, Config_System.过压阈值 is 1100 + 4 = 1104.
''' Each gap between the bases at 1000, 1100, 1400, 1500, 1600 and 2000 is far larger than its
''' block's count. Addr_Monitor and Addr_ModuleInfo_Fun04 both start at 0.
''' </summary>
Module Mod_Enum
    Public Const Addr_Timers As UInt32 = 1000
    Public Const Addr_System As UInt32 = 1100
    Public Const Addr_Input As UInt32 = 1400
    Public Const Addr_Output As UInt32 = 1500
    Public Const Addr_Module As UInt32 = 1600

    Public Const Addr_Adjust As UInt32 = 2000
    Public Const Addr_Monitor As UInt32 = 0

    Public Const Addr_ModuleInfo_Fun04 As UInt32 = 0

    ''' <summary>
    ''' Unlike CompanyJZ, this enum has no reserved gap, so UAB1系数 is offset 6 here rather than 9.
    ''' 总数 is 14.
    ''' </summary>
    Enum Adjust_XS
        UA1系数 = 0
        UB1系数
        UC1系数
        UA2系数
        UB2系数
        UC2系数

        UAB1系数
        UBC1系数
        UCA1系数
        UAB2系数
        UBC2系数
        UCA2系数
        正常延时系数1
        正常延时系数2

        总数
    End Enum

    ''' <summary>
    ''' The trailing digits in the reserved names do not track the values: 保留15 is actually 26. Only
    ''' 保留41 and 保留42 match their values. 总数 is 43.
    ''' </summary>
    Enum Monitor
        保留0 = 0
        一路开关状态
        一路异常
        输出口状态
        保留4

        一路UAB
        一路UBC
        一路UCA
        一路UA
        一路UB
        一路UC
        一路UA相位
        一路UB相位
        一路UC相位
        一路频率
        保留
        二路UAB
        二路UBC
        二路UCA
        二路UA
        二路UB
        二路UC
        二路UA相位
        二路UB相位
        二路UC相位
        二路频率
        保留15
        一路电压正常延时时间
        二路电压正常延时时间
        ATS状态
        ATS状态延时值
        一路状态
        一路状态延时值
        二路状态
        二路状态延时值

        控制器型号
        控制器软件版本
        控制器硬件版本
        发布年
        发布月
        发布日
        保留41
        保留42

        总数
    End Enum

    ''' <summary>
    ''' With no explicit value the first member is still 0, so these registers occupy 1600 to 1603.
    ''' </summary>
    Enum Config_Module
        切换优先级设置
        模块地址
        自动_手动
        分断位设置

        总数
    End Enum

    ''' <summary>
    ''' This enum has 23 entries, so from Addr_System the block spans 1100 to 1122.
    ''' </summary>
    Enum Config_System
        供电系统
        额定电压
        额定频率
        过压使能
        过压阈值
        过压返回值
        过压延时值
        保留7
        欠压阈值
        欠压返回值
        欠压延时值
        过频使能
        过频阈值
        过频返回值
        过频延时值
        欠频使能
        欠频阈值
        欠频返回值
        欠频延时值
        缺相监测使能
        逆相序监测使能
        保留21
        保留22
        总数
    End Enum

    ''' <summary>
    ''' Holds only 总数, which is 0, so the block at Addr_Input has no items.
    ''' </summary>
    Enum Config_Input
        总数
    End Enum

    Enum Config_Output
        输出口1设置
        输出口2设置
        总数
    End Enum

    ''' <summary>
    ''' This enum has 12 entries, so the block spans 1000 to 1011 from Addr_Timers.
    ''' </summary>
    Enum Config_Timers
        一路电压异常延时时间
        二路电压异常延时时间
        发电机组开机延时
        发电机组停机延时
        合闸延时
        分闸延时
        过转换延时
        开关转换间隔
        保留8
        保留9
        保留10
        保留11

        总数
    End Enum

    ''' <summary>
    ''' The controls sit at even offsets 0, 2 and 4, with reserved entries at 1, 3 and 5.
    ''' HAT520_Fun05 below has the same layout.
    ''' </summary>
    Enum Fun_05
        遥控1路合闸 = 0
        保留1
        遥控2路合闸
        保留3
        自动_手动
        保留5
        总数
    End Enum

    Enum HAT520_Fun05
        遥控一路合闸 = 0
        保留1
        遥控二路合闸
        保留2
        自动手动模式
        保留5
        总数
    End Enum

    ''' <summary>
    ''' Name slots take offsets 0–9 and version slots 10–14 from Addr_ModuleInfo_Fun04, so 版本号1 is
    ''' at 10.
    ''' </summary>
    Enum ModuleInfo_Fun04
        模块名称1
        模块名称2
        模块名称3
        模块名称4
        模块名称5
        模块名称6
        模块名称7
        模块名称8
        模块名称9
        模块名称10
        版本号1
        版本号2
        版本号3
        版本号4
        版本号5
        总数
    End Enum

    Enum Jiankong_0
        保留0 = 0
        保留1
        保留2
        保留3
        保留4
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15
        总数
    End Enum
    ''' <summary>
    ''' Nine named positions occupy 0–8, and 9–15 are reserved. Every Jiankong_ enum has 16
    ''' positions, with 总数 equal to 16.
    ''' </summary>
    Enum Jiankong_1
        一路开关状态 = 0
        一路正常
        二路开关状态
        二路正常
        自动_手动
        一路切换优先
        二路切换优先
        发电机开机输出状态
        强制分断输入口状态

        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15

        总数
    End Enum

    ''' <summary>
    ''' Line one's flags take 0–6 and line two's take 8–14, so matching conditions differ by 8 (一路缺相
    ''' is 3, 二路缺相 is 11).
    ''' </summary>
    Enum Jiankong_2
        一路异常 = 0
        一路电压过高
        一路电压过低
        一路缺相
        一路逆相序
        一路过频
        一路欠频
        保留7

        二路异常
        二路电压过高
        二路电压过低
        二路缺相
        二路逆相序
        二路过频
        二路欠频

        保留15
        总数
    End Enum

    ''' <summary>
    ''' Only positions 0 and 1 are named. The rest are reserved up to 15.
    ''' </summary>
    Enum Jiankong_3
        可编程输出口1状态 = 0
        可编程输出口2状态

        保留2
        保留3
        保留4
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15

        总数
    End Enum

    ''' <summary>
    ''' All 16 positions are reserved. Like Jiankong_0, it only fixes 总数 at 16.
    ''' </summary>
    Enum Jiankong_4
        保留0 = 0
        保留1
        保留2
        保留3
        保留4
        保留5
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        保留14
        保留15

        总数
    End Enum

End Module
