''' <summary>
''' Declares a register map for a HAT560 device: UInt16 base addresses and enums that number the
''' items inside each block from zero. As the note below says, a register's address is a block base
''' plus an enum member. Members without an explicit value count up by one, so each enum's last
''' member, 总数, equals its item count. The bases are public fields rather than constants, so any
''' caller can change one, and every later address built from it moves with it.
''' </summary>
Module Mod_ComProtocol
    'u16Addr + AnyAddress
    Public JianKongAddr As UInt16 = 0
    Public HAT560_RConfig_InitAddr As UInt16 = 20
    Public HAT560_WConfig_Addr1 As UInt16 = 0
    Public HAT560_WConfig_Addr2 As UInt16 = 66

    ''' <summary>
    ''' With the base-plus-offset scheme, HAT560_Adjust.定时试机时钟年 (offset 7) sits at &amp;H0080 + 7 =
    ''' 135.
    ''' </summary>
    Public HAT560_Adjust_Addr As UInt16 = &H0080
    Public CompanyJZAddr As UInt16 = &H33

    ''' <summary>
    ''' Three reserved entries keep UAB1系数 at offset 9, so from CompanyJZAddr (&amp;H33 = 51) it
    ''' sits at 60, and 总数 is 15.
    ''' </summary>
    Enum CompanyJZ
        UA1系数 = 0
        UB1系数
        UC1系数
        UA2系数
        UB2系数
        UC2系数
        保留1
        保留2
        保留3
        UAB1系数
        UBC1系数
        UCA1系数
        UAB2系数
        UBC2系数
        UCA2系数
        总数
    End Enum

    Enum HAT560_AddrAny
        时钟年 = 0
        时钟月
        时钟日
        时钟时
        时钟分
        时钟秒
        时钟星期
        总数
    End Enum

    ''' <summary>
    ''' The same seven clock fields as HAT560_AddrAny occupy offsets 0–6, the timed-test fields
    ''' follow at 7–17, and 总数 is 20.
    ''' </summary>
    Enum HAT560_Adjust
        时钟年 = 0
        时钟月
        时钟日
        时钟时
        时钟分
        时钟秒
        时钟星期
        定时试机时钟年
        定时试机时钟月
        定时试机时钟日
        定时试机时钟时
        定时试机时钟分
        定时试机时钟秒
        定时试机时钟星期
        定时试机循环周期
        定时试机持续时间
        定时试机持续剩余时间
        定时试机带载
        保留1
        保留2
        总数
    End Enum

    ''' <summary>
    ''' The reserved entries pad the groups so that 模块地址 lands at 28 and 总数 at 51. Inserting or
    ''' removing any member shifts every later offset.
    ''' </summary>
    Enum HAT560_Config1
        一路电压正常延时时间 = 0
        一路电压异常延时时间
        二路电压正常延时时间
        二路电压异常延时时间
        合闸延时
        分闸延时
        开关转换间隔
        过转换延时
        再扣合闸延时
        再扣分闸延时
        油机开机延时时间
        油机停止延时时间
        循环运行时间
        循环停机时间
        发电机供电延时

        额定电压
        电压过高阈值
        电压过高返回阈值
        电压过低阈值
        电压过低返回阈值
        过频阈值
        过频返回阈值
        欠频阈值
        欠频返回阈值
        保留2
        保留3
        保留4
        保留5

        模块地址
        口令
        系统类型设置
        分断位设置
        接线输入设置
        切换优先级设置
        输出口1设置
        输出口2设置
        输出口3设置
        输出口4设置
        输出口5设置
        可编程输入口1设置
        可编程输入口2设置
        可编程输入口3设置
        可编程输入口4设置
        保留6
        保留7
        保留8
        保留9
        保留10
        保留11
        保留12
        保留13
        总数
    End Enum

    ''' <summary>
    ''' Offsets 0–3, meant to be added to HAT560_WConfig_Addr2 (66), so 停止位 would be 69.
    ''' </summary>
    Enum HAT560_Config2
        语言设置 = 0
        功能设置
        手动自动
        停止位
        总数
    End Enum

    Enum HAT560_Fun05
        遥控一路合闸 = 0
        遥控一路分闸
        遥控二路合闸
        遥控二路分闸
        自动手动模式
        一路主用状态
        二路主用状态
        报警复位
        遥控油机开机
        遥控油机停机
        总数
    End Enum

    Enum HAT560_Fun11
        控制器型号 = 0
        控制器版本号
        保留1
        保留2
        出厂年限
        出厂月日
        总数
    End Enum


    ''' <summary>
    ''' The names match the first members of JianKong1 to JianKong4 in order, so the values 0–3
    ''' select one of those four 16-position enums.
    ''' </summary>
    Enum HAT560_JianKongBit
        一路开关状态 = 0
        一般警告
        二路电压异常
        一路切换优先输入
        总数
    End Enum


    ''' <summary>
    ''' Reserved gaps place 一路频率 at 15 and 二路频率 at 16, and 总数 is 20.
    ''' </summary>
    Enum HAT560_Jiankong
        一路电压UAB = 0
        一路电压UBC
        一路电压UCA

        二路电压UAB
        二路电压UBC
        二路电压UCA

        一路电压UA
        一路电压UB
        一路电压UC

        二路电压UA
        二路电压UB
        二路电压UC

        保留1
        保留2
        保留3

        一路频率
        二路频率

        保留4
        保留5
        保留6

        总数
    End Enum

    ''' <summary>
    ''' The 16 entries run from 0 to 15, and 总数 is 16. JianKong2 to JianKong4 use the same layout.
    ''' </summary>
    Enum JianKong1
        一路开关状态 = 0
        一路电压正常
        二路开关状态
        二路电压正常
        自动或者手动模式
        一路切换优先
        二路切换优先
        发电机开机输出状态
        严重故障
        一路开关报警
        二路开关报警
        一路合闸失败
        二路合闸失败
        一路分闸失败
        二路分闸失败
        开关转换失败
        总数
    End Enum


    Enum JianKong2
        一般警告 = 0
        一路电压过高
        一路电压过低
        一路缺相
        二路电压过高
        二路电压过低
        二路缺相
        保留1
        一路过频
        一路欠频
        二路过频
        二路欠频
        公共报警
        延时报警输出
        可编程输入口1状态
        一路电压异常
        总数
    End Enum

    Enum JianKong3
        二路电压异常 = 0
        一路发电机开机
        二路发电机开机
        一路逆相序
        二路逆相序
        可编程口1输出
        可编程口2输出
        保留1
        保留2
        可编程输入口2状态
        可编程输入口3状态
        可编程输入口4状态
        可编程输出口3状态
        可编程输出口4状态
        可编程输出口5状态
        远程开机输入
        总数
    End Enum

    Enum JianKong4
        一路切换优先输入 = 0
        二路切换优先输入
        强制分断输入
        保留0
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
        总数
    End Enum

End Module
