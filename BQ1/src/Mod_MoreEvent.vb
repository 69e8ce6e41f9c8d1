' Reads a device's extended event log through ReadWriteData and turns the raw registers into
' display strings in one of three languages, using GetDisplayStr. ReadMoreEventlog_Big reads a
' header count, fills MoreEventRecord_Big with one entry per event and stores each record's base
' address. A caller then passes one of those addresses to ReadMoreEventlog_Small, which fills
' MoreEventRecord_Small with that event's 60 measurement samples. ClearMoreEvent zeroes the two
' header registers, and the module's events tell listeners when a header read has finished or a
' clear has succeeded.
Imports NorleNix

Public Module Mod_MoreEvent


    ''' <summary>
    ''' Register 30000 holds the record count and 30001 an ordering index, and the records start at
    ''' 30002.
    ''' </summary>
    Public Const MoreEventAddr As UInt32 = 30000
    Public MoreEventRecord_Big() As _MoreEventRecord_Big
    Public MoreEventRecord_Small() As _MoreEventRecord_Small
    Public MoreEventRecord_SmallAddr As UInt32
    ''' <summary>
    ''' The code read from a record header indexes these 12 entries, and the Chinese, Traditional
    ''' and English arrays line up entry for entry.
    ''' </summary>
    Public MoreEvent_C() As String = {"自动执行分闸", "自动执行S1合闸", "自动执行S2合闸", "保留", _
                                      "手动操作按键分闸", "手动操作按键S1合闸", "手动操作按键S2合闸", "保留", _
                                      "遥控操作按键分闸", "遥控操作按键S1合闸", "遥控操作按键S2合闸", "保留"}
    Public MoreEvent_TW() As String = {"自動执行切離", "自動执行S1投入", "自動执行S2投入", "保留", _
                                       "手動操作按键切離", "手動操作按键S1投入", "手動操作按键S2投入", "保留", _
                                       "遥控操作按键切離", "遥控操作按键S1投入", "遥控操作按键S2投入", "保留"}
    Public MoreEvent_E() As String = {"Auto Action Open", "Auto Action S1 Close", "Auto Action S2 Close", "Reserved", _
                                      "Manual Key Open", "Manual Key S1 Close", "Manual Key S2 Close", "Reserved", _
                                      "Remote Key Open", "Remote Key S1 Close", "Remote Key S2 Close", "Reserved"}
    ''' <summary>
    ''' S1 and S2 voltage states, indexed by the low (S1) and high (S2) byte of a sample's state
    ''' register. Index 5 is generator start for S1 and over current for S2.
    ''' </summary>
    Public Volt_status1_C() As String = {"S1过压", "S1缺相", "S1过频", "S1欠频", "S1欠压", "发电机开机", "S1相序错", "S1正常"}
    Public Volt_status1_TW() As String = {"S1過壓", "S1缺相", "S1過頻", "S1欠頻", "S1欠壓", "發電機開機", "S1相序錯", "S1正常"}
    Public Volt_status1_E() As String = {"S1 Over Volt", "S1 Loss of Phase", "S1 Over Freq", "S1 Under Freq", "S1 Under Volt", "Gens Start", "S1 Phase Sequence Wrong", "S1 Normal"}
    Public Volt_status2_C() As String = {"S2过压", "S2缺相", "S2过频", "S2欠频", "S2欠压", "负载过流", "S2相序错", "S2正常"}
    Public Volt_status2_TW() As String = {"S2過壓", "S2缺相", "S2過頻", "S2欠頻", "S2欠壓", "負載過流", "S2相序錯", "S2正常"}
    Public Volt_status2_E() As String = {"S2 Over Volt", "S2 Loss of Phase", "S2 Over Freq", "S2 Under Freq", "S2 Under Volt", "Over Current", "S2 Phase Sequence Wrong", "S2 Normal"}
    ''' <summary>
    ''' The labels follow the order of the fields in _MoreEventRecord_Small.
    ''' </summary>
    Public Display_Item_C() As String = {"UA1", "UB1", "UC1", "UA2", "UB2", "UC2", "IA", "IB", "IC", "Fre.1", "Fre.2", "PF", "kW"}

    ''' <summary>
    ''' MoreEvent_SmallAddr is the record's base register, which ReadMoreEventlog_Small takes as its
    ''' argument.
    ''' </summary>
    Public Structure _MoreEventRecord_Big
        Dim EventType As String
        Dim EventDate As String
        Dim EventTime As String
        Dim MoreEvent_SmallAddr As UInt32
    End Structure
    Public Structure _MoreEventRecord_Small
        Dim VA1 As String
        Dim VB1 As String
        Dim VC1 As String
        Dim VA2 As String
        Dim VB2 As String
        Dim VC2 As String
        Dim IA As String
        Dim IB As String
        Dim IC As String
        Dim 频率1 As String
        Dim 频率2 As String
        Dim 功率因数 As String
        Dim 功率 As String
        Dim S1电压情况 As String
        Dim S2电压情况 As String
    End Structure

    ''' <summary>
    ''' Offsets of the four header registers: word 1 packs year (low byte) and month (high byte),
    ''' word 2 day and hour, and word 3 minute and second.
    ''' </summary>
    Enum enum_MoreEventRecord_Big
        事件 = 0
        年月 = 1
        日时 = 2
        分秒 = 3
        总数 = 4
    End Enum
    ''' <summary>
    ''' Offsets within one 15-register sample: power spans two registers (low word first), and word
    ''' 14 packs S1 state in its low byte and S2 state in its high byte.
    ''' </summary>
    Enum enum_MoreEventRecord_Small
        VA1 = 0
        VB1 = 1
        VC1 = 2
        VA2 = 3
        VB2 = 4
        VC2 = 5
        IA = 6
        IB = 7
        IC = 8
        频率1 = 9
        频率2 = 10
        功率因数 = 11
        功率_低位 = 12
        功率_高位 = 13
        S1S2电压情况 = 14
        总数 = 15
    End Enum
    ''' <summary>
    ''' ReadMoreEventlog_Big declares its own local selectID, so reading the log does not set this
    ''' field.
    ''' </summary>
    Public selectID As Integer
    Public Event ReadMoreOverEvent_Big()
    Public Function ReadMoreEventlog_Big() As Boolean
        ' 904 is the 4 header registers plus 60 samples of 15 registers each.
        Dim RecordLen As Integer = 904
        Dim i As Int16
        Dim Data As Byte
        Dim startID As Int16 '起始事件的ID号
        Dim selectID As Int16
        Dim get_val As Boolean
        Try
            ProgressBarShow(20)
            Get_Val = ReadWriteData(ModAddr, 3, MoreEventAddr, 2, 0, -1, 100)
            If Not Get_Val Then Return False
            ProgressBarShow(40)
            startID = InData(0)
            selectID = InData(1)
            ' With no records the array becomes empty and the function returns True, and Finally
            ' still raises ReadMoreOverEvent_Big.
            If startID = 0 Then ReDim MoreEventRecord_Big(-1) : Return True
            ReDim MoreEventRecord_Big(startID - 1)
            For i = 0 To startID - 1
                Get_Val = ReadWriteData(ModAddr, 3, 30002 + RecordLen * i, 4, 0, -1, 100)
                If Not Get_Val Then Return False
                ProgressBarShow(40 + 10 * (i + 1))
                ' An event code above 255 cannot fit the Byte, so the conversion throws and the
                ' Catch makes the function return False.
                Data = InData(0)
                MoreEventRecord_Big(i).EventType = GetDisplayStr(MoreEvent_C, MoreEvent_TW, MoreEvent_E, Data)
                ' The year is only its two low digits with "20" put in front.
                MoreEventRecord_Big(i).EventDate = "20" & Right(Format((InData(1) Mod 256), "00"), 2) & "-" & Right(Format((InData(1) >> 8), "00"), 2) & "-" & Right(Format((InData(2) Mod 256), "00"), 2)
                MoreEventRecord_Big(i).EventTime = Format((InData(2) >> 8), "00") & ":" & Format((InData(3) Mod 256), "00") & ":" & Format((InData(3) >> 8), "00")
                MoreEventRecord_Big(i).MoreEvent_SmallAddr = 30002 + RecordLen * i
            Next
            ProgressBarShow(95)
            ' Puts the records in display order. With 5 records and selectID 2, [0,1,2,3,4]
            ' becomes [1,0,2,3,4] and then [1,0,4,3,2]. With fewer than 5 records, or with
            ' selectID 0, the whole list is simply reversed.
            If startID < 5 Then
                Array.Reverse(MoreEventRecord_Big)
            Else
                If selectID = 0 Then
                    Array.Reverse(MoreEventRecord_Big)
                Else
                    Array.Reverse(MoreEventRecord_Big, 0, selectID)
                    Array.Reverse(MoreEventRecord_Big, selectID, startID - selectID)
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Raised on success, on failure and on an exception alike, so listeners must check the
            ' array and not assume the read worked.
            RaiseEvent ReadMoreOverEvent_Big()
        End Try
    End Function
    Public Function ReadMoreEventlog_Small(ByVal startAddr As UInt32) As Boolean
        Dim RecordLen As Integer = 15
        Dim i As Int16
        Dim n As Integer
        Try


            ' Skips the 4 header registers and reads all 900 sample registers in a single request.
            Dim Get_Val As Boolean = ReadWriteData(ModAddr, 3, startAddr + 4, RecordLen * 60, 0, 0, 90)
            If Not Get_Val Then Return False
            ReDim MoreEventRecord_Small(59)
            For i = 0 To 59
                n = i * RecordLen
                ' A register that reads 0xFFFF is treated as 0 in every field.
                MoreEventRecord_Small(i).VA1 = IIf(InData(n + 0) <> &HFFFF, InData(n + 0), 0)
                MoreEventRecord_Small(i).VB1 = IIf(InData(n + 1) <> &HFFFF, InData(n + 1), 0)
                MoreEventRecord_Small(i).VC1 = IIf(InData(n + 2) <> &HFFFF, InData(n + 2), 0)
                MoreEventRecord_Small(i).VA2 = IIf(InData(n + 3) <> &HFFFF, InData(n + 3), 0)
                MoreEventRecord_Small(i).VB2 = IIf(InData(n + 4) <> &HFFFF, InData(n + 4), 0)
                MoreEventRecord_Small(i).VC2 = IIf(InData(n + 5) <> &HFFFF, InData(n + 5), 0)
                ' Currents are stored in tenths, and frequencies and power factor in hundredths.
                MoreEventRecord_Small(i).IA = Format(IIf(InData(n + 6) <> &HFFFF, InData(n + 6), 0) / 10, "0.0")
                MoreEventRecord_Small(i).IB = Format(IIf(InData(n + 7) <> &HFFFF, InData(n + 7), 0) / 10, "0.0")
                MoreEventRecord_Small(i).IC = Format(IIf(InData(n + 8) <> &HFFFF, InData(n + 8), 0) / 10, "0.0")
                MoreEventRecord_Small(i).频率1 = Format(IIf(InData(n + 9) <> &HFFFF, InData(n + 9), 0) / 100, "0.00")
                MoreEventRecord_Small(i).频率2 = Format(IIf(InData(n + 10) <> &HFFFF, InData(n + 10), 0) / 100, "0.00")
                MoreEventRecord_Small(i).功率因数 = Format(IIf(InData(n + 11) <> &HFFFF, InData(n + 11), 0) / 100, "0.00")
                ' The high word is register 13 and the low word is register 12. For example, 1 and
                ' 16 give 65552, which is shown as "6555.2".
                MoreEventRecord_Small(i).功率 = Format(Cint32(CUInt((IIf(InData(n + 13) <> &HFFFF, InData(n + 13), 0) * 65536# + IIf(InData(n + 12) <> &HFFFF, InData(n + 12), 0)))) / 10, "0.0")

                ' The low byte picks the S1 text and the high byte the S2 text. If the whole
                ' register is 0xFFFF, both fields become "0".
                MoreEventRecord_Small(i).S1电压情况 = (IIf(InData(n + 14) <> &HFFFF, GetDisplayStr(Volt_status1_C, Volt_status1_TW, Volt_status1_E, InData(n + 14) And &HFF), 0))
                MoreEventRecord_Small(i).S2电压情况 = (IIf(InData(n + 14) <> &HFFFF, GetDisplayStr(Volt_status2_C, Volt_status2_TW, Volt_status2_E, InData(n + 14) >> 8), 0))
            Next
            ProgressBarShow(100)
            Return True
        Catch ex As Exception
            Return False
        Finally
        End Try
    End Function

    Public Event Clear_MoreEvent()

    Public Function ClearMoreEvent() As Boolean

        Dim get_val As Boolean
        ' Writes 0 to 30000 and then to 30001, addressing unit 0 rather than ModAddr. It stops at
        ' the first failed write, and Clear_MoreEvent is raised only after both writes succeed.
        get_val = ReadWriteData(0, 6, MoreEventAddr, 0, 0, -1, 100)
        If Not get_val Then Return False
        get_val = ReadWriteData(0, 6, 30001, 0, 0, -1, 100)
        If Not get_val Then Return False
        RaiseEvent Clear_MoreEvent()
        Return True
    End Function


End Module
