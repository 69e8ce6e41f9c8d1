' Copies a block of shared configuration slots into this form's controls and back. The combo boxes
' hold slots 30–33 as selected indices, and nine edit controls hold slots 15–23. On load, the
' combo lists and labels are filled in Chinese or English according to InitValue(1), and then the
' stored values are read in. When the form's enabled state changes, ReadWriteFlag decides whether
' the controls are refreshed from the array or saved to it. Closing also saves, unless
' NOTWriteData is set.
Imports NorleNix.Common
Public Class Frm_System

    ''' <summary>
    ''' This fires on both enabling and disabling, and the direction depends only on ReadWriteFlag,
    ''' not on the new Enabled state.
    ''' </summary>
    Private Sub Frm_System_EnabledChanged(sender As Object, e As System.EventArgs) Handles MyBase.EnabledChanged
        If ReadWriteFlag Then
            ReadValue()
        Else
            WriteValue()
        End If
    End Sub
    Private Sub Frm_System_FormClosed(sender As Object, e As System.EventArgs) Handles MyBase.FormClosed

        ' When NOTWriteData is set, the close skips WriteValue, so control values the user changed
        ' never reach IndataConfig.
        If NOTWriteData Then
            Exit Sub
        End If
        WriteValue()

    End Sub

    Private Sub Frm_System_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' A zero in InitValue(1) selects the Chinese item lists, and any other value selects
        ' English.
        If InitValue(1) = 0 Then
            ComboBox1.Items.AddRange(ParaSet.SystemSet_C)
            ComboBox2.Items.AddRange(ParaSet.BreakSet_C)
            ComboBox3.Items.AddRange(ParaSet.ConnInput_C)
            ComboBox4.Items.AddRange(ParaSet.ChangePri_C)
        Else
            ComboBox1.Items.AddRange(ParaSet.SystemSet_E)
            ComboBox2.Items.AddRange(ParaSet.BreakSet_E)
            ComboBox3.Items.AddRange(ParaSet.ConnInput_E)
            ComboBox4.Items.AddRange(ParaSet.ChangePri_E)
        End If

        ' Linguister clears and refills the same four combo lists, so ReadValue must run after it
        ' for the selected indices to land on the final lists.
        Linguister()
        ReadValue()
    End Sub
    Public Sub ReadValue()
        ' An index outside a combo's item range throws, and the catch only shows a message. The
        ' combos are assigned before the edit controls, so one bad combo slot leaves all nine edit
        ' values unloaded.
        Try
            ComboBox1.SelectedIndex = IndataConfig(30)
            ComboBox2.SelectedIndex = IndataConfig(31)
            ComboBox3.SelectedIndex = IndataConfig(32)
            ComboBox4.SelectedIndex = IndataConfig(33)

            EditConfig_1.CValue = IndataConfig(15)
            EditConfig_2.CValue = IndataConfig(16)
            EditConfig_3.CValue = IndataConfig(17)
            EditConfig_4.CValue = IndataConfig(18)
            EditConfig_5.CValue = IndataConfig(19)
            EditConfig_6.CValue = IndataConfig(20)
            EditConfig_7.CValue = IndataConfig(21)
            EditConfig_8.CValue = IndataConfig(22)
            EditConfig_9.CValue = IndataConfig(23)
        Catch ex As Exception
            MsgBox(Me.Text & "   error")
        End Try
    End Sub
    ''' <summary>
    ''' Values are stored unchecked, so a combo with nothing selected writes -1 into its slot.
    ''' </summary>
    Public Sub WriteValue()

        IndataConfig(30) = ComboBox1.SelectedIndex
        IndataConfig(31) = ComboBox2.SelectedIndex
        IndataConfig(32) = ComboBox3.SelectedIndex
        IndataConfig(33) = ComboBox4.SelectedIndex

        IndataConfig(15) = EditConfig_1.CValue
        IndataConfig(16) = EditConfig_2.CValue
        IndataConfig(17) = EditConfig_3.CValue
        IndataConfig(18) = EditConfig_4.CValue
        IndataConfig(19) = EditConfig_5.CValue
        IndataConfig(20) = EditConfig_6.CValue
        IndataConfig(21) = EditConfig_7.CValue
        IndataConfig(22) = EditConfig_8.CValue
        IndataConfig(23) = EditConfig_9.CValue
    End Sub

    ''' <summary>
    ''' A change to the rated voltage recomputes the display of all four voltage thresholds. The
    ''' volt figure uses integer division, so 105% of 230 gives 24150 \ 100 = 241, with the half
    ''' volt dropped.
    ''' </summary>
    Private Sub EditConfig_1_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_1.CValueChange
        EditConfig_2.CView = EditConfig_2.CValue & "%(" & EditConfig_2.CValue * EditConfig_1.CValue \ 100 & "V)"
        EditConfig_3.CView = EditConfig_3.CValue & "%(" & EditConfig_3.CValue * EditConfig_1.CValue \ 100 & "V)"
        EditConfig_4.CView = EditConfig_4.CValue & "%(" & EditConfig_4.CValue * EditConfig_1.CValue \ 100 & "V)"
        EditConfig_5.CView = EditConfig_5.CValue & "%(" & EditConfig_5.CValue * EditConfig_1.CValue \ 100 & "V)"
    End Sub

    ''' <summary>
    ''' Each threshold's own change refreshes only its own display, using the same percent and volts
    ''' formula with the current rated value.
    ''' </summary>
    Private Sub EditConfig_3_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_3.CValueChange
        EditConfig_3.CView = EditConfig_3.CValue & "%(" & EditConfig_3.CValue * EditConfig_1.CValue \ 100 & "V)"
    End Sub

    Private Sub EditConfig_4_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_4.CValueChange
        EditConfig_4.CView = EditConfig_4.CValue & "%(" & EditConfig_4.CValue * EditConfig_1.CValue \ 100 & "V)"
    End Sub

    Private Sub EditConfig_5_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_5.CValueChange
        EditConfig_5.CView = EditConfig_5.CValue & "%(" & EditConfig_5.CValue * EditConfig_1.CValue \ 100 & "V)"
    End Sub

    ''' <summary>
    ''' Threshold 2 has its own handler in addition to being refreshed from EditConfig_1's handler.
    ''' </summary>
    Private Sub EditConfig_2_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_2.CValueChange
        EditConfig_2.CView = EditConfig_2.CValue & "%(" & EditConfig_2.CValue * EditConfig_1.CValue \ 100 & "V)"
    End Sub

    ''' <summary>
    ''' This uses the same InitValue(1) test as Load to relabel the groups, labels and edit
    ''' captions. The frequency thresholds 6–9 only get names here, with no derived volt display.
    ''' </summary>
    Public Sub Linguister()
        If InitValue(1) = 0 Then
            GroupBox1.Text = "系统选项"
            Label1.Text = "电源类型设置"     '电源类型设置:备机组/主从机/主从双油
            Label2.Text = "开关类型"			 '开关类型:三位/两位式处理
            Label3.Text = "电源接线设置"    '电源结构:三相四线（3P4W）/三相三线（3P3W）
            Label4.Text = "切换优先级"
            GroupBox3.Text = "电压"
            EditConfig_1.CName = "额定电压"
            EditConfig_2.CName = "过高阈值"
            EditConfig_3.CName = "过高返回值"
            EditConfig_4.CName = "过低阈值"
            EditConfig_5.CName = "过低返回值"
            GroupBox2.Text = "频率"
            EditConfig_6.CName = "过高阈值"
            EditConfig_7.CName = "过高返回值"
            EditConfig_8.CName = "过低阈值"
            EditConfig_9.CName = "过低返回值"

            ' Clearing the items resets each combo's selection to -1, so any caller must run
            ' ReadValue afterwards to restore the stored choices.
            ComboBox1.Items.Clear()
            ComboBox2.Items.Clear()
            ComboBox3.Items.Clear()
            ComboBox4.Items.Clear()

            ComboBox1.Items.AddRange(ParaSet.SystemSet_C)
            ComboBox2.Items.AddRange(ParaSet.BreakSet_C)
            ComboBox3.Items.AddRange(ParaSet.ConnInput_C)
            ComboBox4.Items.AddRange(ParaSet.ChangePri_C)

        Else
            GroupBox1.Text = "System Option"
            Label1.Text = "System Type"     '电源类型设置:备机组/主从机/主从双油
            Label2.Text = "Switch Type"			 '开关类型:三位/两位式处理
            Label3.Text = "AC System"    '电源结构:三相四线（3P4W）/三相三线（3P3W）
            Label4.Text = "Priority"
            GroupBox3.Text = "Voltage"
            EditConfig_1.CName = "Rated Voltage"
            EditConfig_2.CName = "High Set Value"
            EditConfig_3.CName = "High Return Value"
            EditConfig_4.CName = "Low Set Value"
            EditConfig_5.CName = "Low Return"
            GroupBox2.Text = "Frequency"
            EditConfig_6.CName = "High Set Value"
            EditConfig_7.CName = "High Return Value"
            EditConfig_8.CName = "Low Set Value"
            EditConfig_9.CName = "Low Return"

            ' The English branch follows the same clear-then-refill order, so switching language
            ' also drops the current selections until they are read again.
            ComboBox1.Items.Clear()
            ComboBox2.Items.Clear()
            ComboBox3.Items.Clear()
            ComboBox4.Items.Clear()

            ComboBox1.Items.AddRange(ParaSet.SystemSet_E)
            ComboBox2.Items.AddRange(ParaSet.BreakSet_E)
            ComboBox3.Items.AddRange(ParaSet.ConnInput_E)
            ComboBox4.Items.AddRange(ParaSet.ChangePri_E)

        End If
    End Sub
End Class
