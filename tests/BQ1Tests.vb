Imports NorleNix
Imports BQ1

''' <summary>
''' The BQ1 detailed event log against the simulated BQ1 behind a pseudo-terminal, over
''' NorleNix.Common.COM as the library's callers open it.
''' </summary>
Public Class BQ1Tests
    Implements IDisposable
    Private ReadOnly Link As New SimPort("bq1.txt")
    Private Raised As Integer

    Public Sub New()
        Common.Frm_MDI = New Form
        Common.ProgressBar = New ToolStripProgressBar
        Common.Language = Common._Language.简体中文
        Common.COM = New IO.Ports.SerialPort(Link.PortName, 9600)
        Common.COM.Open()
        Common.Com_Err = False
        AddHandler Mod_MoreEvent.ReadMoreOverEvent_Big, AddressOf Count
        AddHandler Mod_MoreEvent.Clear_MoreEvent, AddressOf Count
    End Sub

    Private Sub Count()
        Raised += 1
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Mod_MoreEvent.ReadMoreOverEvent_Big, AddressOf Count
        RemoveHandler Mod_MoreEvent.Clear_MoreEvent, AddressOf Count
        Common.COM.Close()
        Common.Com_Err = True
        Link.Dispose()
    End Sub

    Private Function Types() As String
        Return String.Join(",", MoreEventRecord_Big.Select(Function(r) r.EventType))
    End Function

    <Fact>
    Public Sub Five_or_more_events_come_newest_first_from_the_next_slot()
        Assert.True(ReadMoreEventlog_Big())
        Assert.Equal(1, Raised)
        ' Slots hold types 0, 1, 2, 4, 5, 9 and the next slot is 2: slots 1, 0, 5, 4, 3, 2.
        Assert.Equal("自动执行S1合闸,自动执行分闸,遥控操作按键S1合闸,手动操作按键S1合闸,手动操作按键分闸,自动执行S2合闸", Types())
        Assert.Equal("2024-05-01", MoreEventRecord_Big(1).EventDate)
        Assert.Equal("10:20:30", MoreEventRecord_Big(1).EventTime)
        Assert.Equal(30002UI, MoreEventRecord_Big(1).MoreEvent_SmallAddr)
        Common.Language = Common._Language.英文
        Assert.True(ReadMoreEventlog_Big())
        Assert.Equal("Auto Action S1 Close", MoreEventRecord_Big(0).EventType)
        Common.Language = Common._Language.简体中文
    End Sub

    <Fact>
    Public Sub Fewer_than_five_events_come_in_reverse()
        Link.Sim.Registers(30000) = 3
        Assert.True(ReadMoreEventlog_Big())
        Assert.Equal("自动执行S2合闸,自动执行S1合闸,自动执行分闸", Types())
    End Sub

    <Fact>
    Public Sub An_empty_log_gives_an_empty_list_and_still_reports()
        Link.Sim.Registers(30000) = 0
        Assert.True(ReadMoreEventlog_Big())
        Assert.Empty(MoreEventRecord_Big)
        Assert.Equal(1, Raised)
    End Sub

    <Fact>
    Public Sub Samples_scale_a_missing_reading_shows_0_and_a_lost_chunk_fails()
        ' Sample 1 of slot 1: S1 over volt in the low byte, S2 over current in the high byte.
        Link.Sim.Registers(30906 + 4 + 14) = &H500
        ' Two spoiled replies in each of the first two chunks: each chunk has its own three tries.
        Link.Line.SpoilNext(0, 1, 3, 4)
        Assert.True(ReadMoreEventlog_Small(30906))
        Dim s = MoreEventRecord_Small(0)
        Assert.Equal("221", s.VA1)
        Assert.Equal("12.6", s.IA)
        Assert.Equal("50.00", s.频率1)
        Assert.Equal("0.95", s.功率因数)
        Assert.Equal("6554.6", s.功率)
        Assert.Equal("S1过压", s.S1电压情况)
        Assert.Equal("负载过流", s.S2电压情况)
        ' Samples 31 to 60 of this event have &HFFFF in VA2 and Fre.2.
        Assert.Equal("0", MoreEventRecord_Small(59).VA2)
        Assert.Equal("0.00", MoreEventRecord_Small(59).频率2)
        Assert.Equal("228", MoreEventRecord_Small(29).VA2)
        ' The first chunk's three replies spoiled: the later chunks arrive, yet the read fails.
        Link.Line.SpoilNext(0, 1, 2)
        Assert.False(ReadMoreEventlog_Small(30906))
    End Sub

    <Fact>
    Public Sub Clearing_zeroes_the_count_and_the_next_slot()
        Assert.True(ClearMoreEvent())
        Assert.Equal(0, CInt(Link.Sim.Registers(30000)))
        Assert.Equal(0, CInt(Link.Sim.Registers(30001)))
        Assert.Equal(1, Raised)
    End Sub

    <Fact>
    Public Sub A_silent_controller_gives_False()
        Link.Sim.Stop()
        Assert.False(ReadMoreEventlog_Big())
        Assert.False(ClearMoreEvent())
        Assert.Equal(1, Raised)
    End Sub
End Class
