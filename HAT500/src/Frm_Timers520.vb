' Edits eight timer settings held in the shared Define.IndataConfig array through eight EditConfig
' controls. Loading sets labels and then fills the controls from the array. Toggling the form's
' Enabled state either reloads or saves depending on Define.ReadWriteFlag, and closing always
' saves. ReadValue and WriteValue use the same index-to-control mapping, so a value round-trips
' unchanged.
Imports NorleNix

Public Class Frm_Timers520

    Private Sub Frm_Timers520_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        ' A true flag pulls the array into the controls; a false flag pushes control values back
        ' into the array.
        If Define.ReadWriteFlag = True Then
            ReadValue()
        Else
            WriteValue()
        End If
    End Sub

    Private Sub Frm_Timers520_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        WriteValue()
    End Sub

    Private Sub Frm_Timers520_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' For this model the last two editors are hidden and the group box shrinks by two editor
        ' heights, though their values are still read and written.
        If NorleNix.Common.InitValue(0) = "HAT520N" Then
            EditConfig_7.Visible = False
            EditConfig_8.Visible = False
            GroupBox1.Height = GroupBox1.Height - EditConfig_7.Height * 2
        End If
        ' Labels are set before values are loaded.
        Linguister()
        ReadValue()
    End Sub

    Private Sub ReadValue()
        Try
            EditConfig_1.CValue = Define.IndataConfig(0)                           '【电压异常延时】
            EditConfig_2.CValue = Define.IndataConfig(1)
            EditConfig_3.CValue = Define.IndataConfig(2)
            EditConfig_4.CValue = Define.IndataConfig(3)
            EditConfig_5.CValue = Define.IndataConfig(4)
            ' Editors 6 and 7 are crossed with array slots 6 and 5, and WriteValue mirrors this.
            EditConfig_6.CValue = Define.IndataConfig(6)
            EditConfig_7.CValue = Define.IndataConfig(5)
            EditConfig_8.CValue = Define.IndataConfig(7)
            ' The value is shown as tenths of a second, so 25 displays as "2.5s".
            EditConfig_6.CView = Format(EditConfig_6.CValue / 10, "0.0") + "s"    '【过载转换延时】
        Catch ex As Exception
            MsgBox(Text + " - ReadValue() Error!", MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try
    End Sub

    Private Sub WriteValue()
        Try
            Define.IndataConfig(0) = EditConfig_1.CValue
            Define.IndataConfig(1) = EditConfig_2.CValue
            Define.IndataConfig(2) = EditConfig_3.CValue
            Define.IndataConfig(3) = EditConfig_4.CValue
            Define.IndataConfig(4) = EditConfig_5.CValue
            Define.IndataConfig(6) = EditConfig_6.CValue
            Define.IndataConfig(5) = EditConfig_7.CValue
            Define.IndataConfig(7) = EditConfig_8.CValue
        Catch ex As Exception
            MsgBox(Text + " - WriteValue() Error!", MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try
    End Sub

    Private Sub Linguister()
        ' A language setting of 0 selects the Chinese labels; any other value selects English.
        If NorleNix.Common.InitValue(1) = 0 Then
            GroupBox1.Text = "定时器"
            EditConfig_1.CName = "一路电压异常延时"
            EditConfig_2.CName = "二路电压异常延时"
            EditConfig_3.CName = "发电机组开机延时"
            EditConfig_4.CName = "发电机组停机延时"
            EditConfig_5.CName = "合闸延时"
            EditConfig_6.CName = "过转换延时"
            EditConfig_7.CName = "分闸延时"
            EditConfig_8.CName = "开关转换间隔"
        Else
            GroupBox1.Text = "Timers"
            EditConfig_1.CName = "1# Volts Abnormal Delay"
            EditConfig_2.CName = "2# Volts Abnormal Delay"
            EditConfig_3.CName = "Gen Start Delay"
            EditConfig_4.CName = "Gen stop Delay"
            EditConfig_5.CName = "Close Delay"
            EditConfig_6.CName = "Transfer Delay Expired"
            EditConfig_7.CName = "Open Delay"
            EditConfig_8.CName = "Transfer Interval"
        End If
    End Sub

    Private Sub EditConfig_6_CValueChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditConfig_6.CValueChange
        ' Keeps the seconds text in step with each edit, using the same formula as ReadValue.
        EditConfig_6.CView = Format(EditConfig_6.CValue / 10, "0.0") + "s"    '【过载转换延时】
    End Sub
End Class
