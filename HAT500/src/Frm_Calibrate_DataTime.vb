' Shows a device clock and lets the user set it. Load starts Timer1 and sets ComCmd.ReadJZData,
' and closing clears both. Each tick formats the ZJDataTime words into the date and time labels.
' The two buttons fill JZDataBuf with year, month, day, hour, minute, second and weekday, taken
' from the pickers or the PC clock. They then set ComCmd.WriteJZData to an address built from
' ModAddr and HAT560_Adjust_Addr.
Imports NorleNix.Common
Public Class Frm_Calibrate_DataTime

    Private Sub Frm_Calibrate_DataTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DateTimePicker1.Value = Now
        DateTimePicker2.Value = Now
        Timer1.Enabled = True
        ComCmd.ReadJZData = True
    End Sub

    Private Sub Frm_Calibrate_DateTime_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Enabled = False
        ComCmd.ReadJZData = False
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim ZJDate_Tmp As String
        Dim week As UShort
        ' If either error flag is set, the labels show placeholders and both write buttons stay
        ' disabled until a later tick finds no error.
        If ComData_Err Or Com_Err Then
            Date_Label.Text = "XXXX-XX-XX(X)"
            Time_Label.Text = "XX:XX:XX"
            TimeSet_Command.Enabled = False
            PCTime_Command.Enabled = False
        Else
            ' Each word carries two parts, high byte then low byte, and each is printed as its own
            ' decimal number with no padding, so a word of &H0204 gives "24".
            ZJDate_Tmp = CStr(ZJDataTime(0) >> 8)
            ZJDate_Tmp = ZJDate_Tmp & CStr(ZJDataTime(0) And &HFF)
            ZJDate_Tmp = ZJDate_Tmp & "-" & CStr(ZJDataTime(1) >> 8) & CStr(ZJDataTime(1) And &HFF)
            ZJDate_Tmp = ZJDate_Tmp & "-" & CStr(ZJDataTime(2) >> 8) & CStr(ZJDataTime(2) And &HFF)
            ' The low byte of word 6 is the weekday, taken mod 7, so 0 means Sunday, the same
            ' numbering as DayOfWeek written by the buttons.
            week = ZJDataTime(6) And &HFF
            week = week Mod 7
            ' InitValue(1) = 0 selects Chinese weekday names; any other value selects English.
            If InitValue(1) = 0 Then
                Select Case week
                    Case 1
                        ZJDate_Tmp = ZJDate_Tmp & "(一)"
                    Case 2
                        ZJDate_Tmp = ZJDate_Tmp & "(二)"
                    Case 3
                        ZJDate_Tmp = ZJDate_Tmp & "(三)"
                    Case 4
                        ZJDate_Tmp = ZJDate_Tmp & "(四)"
                    Case 5
                        ZJDate_Tmp = ZJDate_Tmp & "(五)"
                    Case 6
                        ZJDate_Tmp = ZJDate_Tmp & "(六)"
                    Case 0
                        ZJDate_Tmp = ZJDate_Tmp & "(日)"
                End Select
            Else
                Select Case week
                    Case 1
                        ZJDate_Tmp = ZJDate_Tmp & "(MON)"
                    Case 2
                        ZJDate_Tmp = ZJDate_Tmp & "(TUE)"
                    Case 3
                        ZJDate_Tmp = ZJDate_Tmp & "(WED)"
                    Case 4
                        ZJDate_Tmp = ZJDate_Tmp & "(THU)"
                    Case 5
                        ZJDate_Tmp = ZJDate_Tmp & "(FRI)"
                    Case 6
                        ZJDate_Tmp = ZJDate_Tmp & "(SAT)"
                    Case 0
                        ZJDate_Tmp = ZJDate_Tmp & "(SUN)"
                End Select
            End If

            ' The words hold only the last two year digits, so "20" is prefixed.
            Date_Label.Text = "20" & ZJDate_Tmp

            ZJDate_Tmp = CStr(ZJDataTime(3) >> 8) & CStr(ZJDataTime(3) And &HFF)
            ZJDate_Tmp = ZJDate_Tmp & ":" & CStr(ZJDataTime(4) >> 8) & CStr(ZJDataTime(4) And &HFF)
            ZJDate_Tmp = ZJDate_Tmp & ":" & CStr(ZJDataTime(5) >> 8) & CStr(ZJDataTime(5) And &HFF)
            Time_Label.Text = ZJDate_Tmp

            TimeSet_Command.Enabled = True
            PCTime_Command.Enabled = True
        End If
    End Sub

    Private Sub TimeSet_Command_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimeSet_Command.Click
        ' ReDim makes seven fresh entries, indices 0 to 6, dropping any earlier contents.
        ReDim JZDataBuf(6)
        ' Substring(2) keeps the last two year digits: 2024 gives "24", and Val turns that into
        ' 24.
        JZDataBuf(0) = Val(DateTimePicker1.Value.Year.ToString.Substring(2))
        JZDataBuf(1) = DateTimePicker1.Value.Month
        JZDataBuf(2) = DateTimePicker1.Value.Day
        JZDataBuf(3) = DateTimePicker2.Value.Hour
        JZDataBuf(4) = DateTimePicker2.Value.Minute
        JZDataBuf(5) = DateTimePicker2.Value.Second
        ' DayOfWeek counts Sunday as 0, the same numbering the tick uses to pick the weekday name.
        JZDataBuf(6) = CInt(DateTimePicker1.Value.DayOfWeek)
        ' ModAddr fills the upper 16 bits; for ModAddr 3 that adds 3 << 16 = 196608 to
        ' HAT560_Adjust_Addr.
        ComCmd.WriteJZData = (ModAddr << 16) + HAT560_Adjust_Addr + 0
    End Sub

    Private Sub PCTime_Command_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PCTime_Command.Click
        ReDim JZDataBuf(6)
        ' The PC time is read once, so all fields come from the same moment.
        Dim pcTime As Date = Now
        JZDataBuf(0) = Val(pcTime.Year.ToString.Substring(2))
        JZDataBuf(1) = pcTime.Month
        JZDataBuf(2) = pcTime.Day
        JZDataBuf(6) = CInt(pcTime.DayOfWeek)
        JZDataBuf(3) = pcTime.Hour
        JZDataBuf(4) = pcTime.Minute
        JZDataBuf(5) = pcTime.Second
        ComCmd.WriteJZData = (ModAddr << 16) + HAT560_Adjust_Addr + 0
    End Sub
End Class
