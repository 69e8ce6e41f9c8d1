''' <summary>
''' Lets the user edit frequency protection settings that live in the shared IndataConfig array, at
''' offsets 2 and 11 through 18 from PY_System. ReadValue copies those slots into the controls and
''' WriteValue copies them back, and the load, enable and close events choose which one runs. The
''' checkboxes enable or disable their groups of settings. The CValueChange handlers show each
''' threshold and return value next to its frequency, which is worked out from the rated value.
''' </summary>
Public Class Frm_Frequency

    ''' <summary>
    ''' ReadWriteFlag decides the direction each time the form's Enabled state changes: True reloads
    ''' the controls from the array, and False saves the controls into it.
    ''' </summary>
    Private Sub Frm_Frequency_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        If ReadWriteFlag = True Then
            ReadValue()
        Else
            WriteValue()
        End If
    End Sub

    Private Sub Frm_Frequency_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' When NOTWriteData is True, closing leaves the array untouched, so edits made since the
        ' last write are dropped.
        If NOTWriteData = True Then Exit Sub
        WriteValue()
    End Sub

    Private Sub Frm_Frequency_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Captions are set before values are read, so the labels are already in place when
        ' ReadValue fills the fields.
        Call Linguister() '多语言
        ReadValue()
    End Sub


    Private Sub ReadValue()
        Try
            ' The rated value is assigned before the value fields 2, 3, 5 and 6, because their
            ' displayed Hz figures are computed from EditConfig_1.
            EditConfig_1.CValue = IndataConfig(PY_System + 2)
            ' Only a stored 1 counts as checked; 0 or any other value leaves the box unchecked.
            ' Changing Checked here also triggers the handler that enables or disables the
            ' matching group.
            CheckBox1.Checked = IIf(IndataConfig(PY_System + 11) = 1, True, False)
            EditConfig_2.CValue = IndataConfig(PY_System + 12)
            EditConfig_3.CValue = IndataConfig(PY_System + 13)
            EditConfig_4.CValue = IndataConfig(PY_System + 14)
            CheckBox2.Checked = IIf(IndataConfig(PY_System + 15) = 1, True, False)
            EditConfig_5.CValue = IndataConfig(PY_System + 16)
            EditConfig_6.CValue = IndataConfig(PY_System + 17)
            EditConfig_7.CValue = IndataConfig(PY_System + 18)

        Catch ex As Exception
            MsgBox(Me.Text + " - ReadValue() Error!", MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try
    End Sub

    Private Sub WriteValue()
        Try
            IndataConfig(PY_System + 2) = EditConfig_1.CValue
            ' Checkbox states are stored as 1 or 0, which matches the test ReadValue applies.
            IndataConfig(PY_System + 11) = IIf(CheckBox1.Checked = True, 1, 0)
            IndataConfig(PY_System + 12) = EditConfig_2.CValue
            IndataConfig(PY_System + 13) = EditConfig_3.CValue
            IndataConfig(PY_System + 14) = EditConfig_4.CValue
            IndataConfig(PY_System + 15) = IIf(CheckBox2.Checked = True, 1, 0)
            IndataConfig(PY_System + 16) = EditConfig_5.CValue
            IndataConfig(PY_System + 17) = EditConfig_6.CValue
            IndataConfig(PY_System + 18) = EditConfig_7.CValue


        Catch ex As Exception
            MsgBox(Me.Text + " - WriteValue() Error!", MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try
    End Sub

    Public Sub Linguister() '多语言
        ' An InitValue(1) of 0 selects the Chinese captions, and any other value selects the
        ' English ones.
        If NorleNix.Common.InitValue(1) = 0 Then
            GroupBox2.Text = "频率"
            EditConfig_1.CName = "额定频率"
            CheckBox1.Text = "过频保护"
            EditConfig_2.CName = "阈值"
            EditConfig_3.CName = "返回值"
            EditConfig_4.CName = "延时值"
            CheckBox2.Text = "欠频保护"
            EditConfig_5.CName = "阈值"
            EditConfig_6.CName = "返回值"
            EditConfig_7.CName = "延时值"
        Else
            GroupBox2.Text = "Frequency"
            EditConfig_1.CName = "Rated Frequency"
            CheckBox1.Text = "Over Frequency"
            EditConfig_2.CName = "Set Value"
            EditConfig_3.CName = "Return"
            EditConfig_4.CName = "Delay"
            CheckBox2.Text = "Under Frequency"
            EditConfig_5.CName = "Set Value"
            EditConfig_6.CName = "Return"
            EditConfig_7.CName = "Delay"

        End If
    End Sub


    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        GroupBox6.Enabled = CheckBox1.Checked
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        GroupBox7.Enabled = CheckBox2.Checked
    End Sub

    ''' <summary>
    ''' Shows the raw value followed by value times rated value divided by 1000, to one decimal
    ''' place. For example, 1020 with a rated value of 50 gives 1020*50/1000 = 51, displayed as
    ''' "1020%(51.0Hz)".
    ''' </summary>
    Private Sub EditConfig_2_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_2.CValueChange
        EditConfig_2.CView = EditConfig_2.CValue & "%(" & Format(EditConfig_2.CValue * EditConfig_1.CValue / 1000, "0.0") & "Hz)"
    End Sub

    Private Sub EditConfig_3_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_3.CValueChange
        EditConfig_3.CView = EditConfig_3.CValue & "%(" & Format(EditConfig_3.CValue * EditConfig_1.CValue / 1000, "0.0") & "Hz)"
    End Sub

    Private Sub EditConfig_5_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_5.CValueChange
        EditConfig_5.CView = EditConfig_5.CValue & "%(" & Format(EditConfig_5.CValue * EditConfig_1.CValue / 1000, "0.0") & "Hz)"
    End Sub

    Private Sub EditConfig_6_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_6.CValueChange
        EditConfig_6.CView = EditConfig_6.CValue & "%(" & Format(EditConfig_6.CValue * EditConfig_1.CValue / 1000, "0.0") & "Hz)"
    End Sub

    ''' <summary>
    ''' Fields 2, 3, 5 and 6 all depend on the rated value, so a change to it refreshes all four
    ''' displays. The delay fields 4 and 7 are not included because they have no Hz display.
    ''' </summary>
    Private Sub EditConfig_1_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_1.CValueChange
        EditConfig_2.CView = EditConfig_2.CValue & "%(" & Format(EditConfig_2.CValue * EditConfig_1.CValue / 1000, "0.0") & "Hz)"
        EditConfig_3.CView = EditConfig_3.CValue & "%(" & Format(EditConfig_3.CValue * EditConfig_1.CValue / 1000, "0.0") & "Hz)"
        EditConfig_5.CView = EditConfig_5.CValue & "%(" & Format(EditConfig_5.CValue * EditConfig_1.CValue / 1000, "0.0") & "Hz)"
        EditConfig_6.CView = EditConfig_6.CValue & "%(" & Format(EditConfig_6.CValue * EditConfig_1.CValue / 1000, "0.0") & "Hz)"
    End Sub
End Class
