''' <summary>
''' The event log page. Button1 asks state 7 of HAT560_Main to read the log, which ends in ReadLog;
''' Button2 asks state 8 to clear it. The eight columns are the eight texts of ReadEvent.
''' </summary>
Public Class Frm_Event
    Private Shared Heads_C() As String = {"日期时间", "A电源电压(V)", "B电源电压(V)", "A电源频率(Hz)", "B电源频率(Hz)", "事件", "A电源状态", "B电源状态"}
    Private Shared Heads_E() As String = {"Date/Time", "A Power Volts(V)", "B Power Volts(V)", "A Power Freq(Hz)", "B Power Freq(Hz)", "Event", "A Power State", "B Power State"}

    Private Sub Frm_Event_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Linguister()
    End Sub

    ''' <summary>
    ''' Puts one row in the grid for each entry of EventLog, in the order read, newest first.
    ''' </summary>
    Public Sub ReadLog()
        Linguister()
        DataGridView1.Rows.Clear()
        For n As Integer = 0 To EventLog.GetLength(0) - 1
            DataGridView1.Rows.Add(EventLog(n, 0), EventLog(n, 1), EventLog(n, 2), EventLog(n, 3), EventLog(n, 4), EventLog(n, 5), EventLog(n, 6), EventLog(n, 7))
        Next
    End Sub

    Private Sub Linguister()
        ' 0 selects Chinese texts; any other value selects English.
        Dim heads() As String = IIf(InitValue(1) = 0, Heads_C, Heads_E)
        For i As Integer = 0 To 7
            DataGridView1.Columns(i).HeaderText = heads(i)
        Next
        Text = IIf(InitValue(1) = 0, "事件记录", "Event Log")
        Button1.Text = IIf(InitValue(1) = 0, "读取记录", "Read Log")
        Button2.Text = IIf(InitValue(1) = 0, "清除记录", "Clear Log")
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ComCmd.ReadEventLog = True
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        If MsgBox(Info(ParaSet.info_Text.清除历史记录提示), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Info(ParaSet.info_Text.提示)) = MsgBoxResult.Yes Then
            ComCmd.ClrEventLog = True
        End If
    End Sub
End Class
