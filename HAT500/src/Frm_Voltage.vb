''' <summary>
''' Edits a block of voltage-protection settings held in the shared IndataConfig array, at offsets
''' 1, 3–6 and 8–10 from PY_System. Load sets captions, then copies array values into the controls.
''' WriteValue copies them back when the form closes, unless NOTWriteData is set. Each change of
''' Enabled either reloads or commits, depending on the shared ReadWriteFlag. The value-change
''' handlers show four of the fields as a percentage of the rated voltage, with the equivalent volts
''' beside it.
''' </summary>
Public Class Frm_Voltage

    Private Sub Frm_Voltage_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        ' This lets outside code refresh or commit the form by toggling Enabled, since ReadValue
        ' and WriteValue are private.
        If ReadWriteFlag = True Then
            ReadValue()
        Else
            WriteValue()
        End If
    End Sub

    Private Sub Frm_Voltage_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' When NOTWriteData is set, closing the form discards the edits and leaves IndataConfig
        ' unchanged.
        If NOTWriteData = True Then Exit Sub
        WriteValue()
    End Sub

    Private Sub Frm_Voltage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captions are set first. Assigning values afterwards raises the CValueChange handlers,
        ' which rebuild each field's CView text.
        Linguister()
        ReadValue()
    End Sub

    Private Sub ReadValue()
        Try
            ' An exception at any assignment skips every later one, so the remaining controls keep
            ' their previous values.
            EditConfig_1.CValue = IndataConfig(PY_System + 1)
            ' Only a stored 1 checks the box. Checking it raises CheckBox1_CheckedChanged, which
            ' enables GroupBox1.
            CheckBox1.Checked = IIf(IndataConfig(PY_System + 3) = &H1, True, False)
            EditConfig_2.CValue = IndataConfig(PY_System + 4)
            EditConfig_3.CValue = IndataConfig(PY_System + 5)
            EditConfig_4.CValue = IndataConfig(PY_System + 6)
            EditConfig_5.CValue = IndataConfig(PY_System + 8)
            EditConfig_6.CValue = IndataConfig(PY_System + 9)
            EditConfig_7.CValue = IndataConfig(PY_System + 10)
        Catch ex As Exception
            MsgBox(Text + " - ReadValue() Error!", MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
        End Try
    End Sub

    Private Sub WriteValue()
        Try
            IndataConfig(PY_System + 1) = EditConfig_1.CValue
            ' The check box is stored as exactly 1 or 0, the same encoding ReadValue tests for.
            IndataConfig(PY_System + 3) = IIf(CheckBox1.Checked = True, &H1, &H0)
            IndataConfig(PY_System + 4) = EditConfig_2.CValue
            IndataConfig(PY_System + 5) = EditConfig_3.CValue
            IndataConfig(PY_System + 6) = EditConfig_4.CValue
            IndataConfig(PY_System + 8) = EditConfig_5.CValue
            IndataConfig(PY_System + 9) = EditConfig_6.CValue
            IndataConfig(PY_System + 10) = EditConfig_7.CValue
        Catch ex As Exception
            MsgBox(Text + " - WriteValue() Error!", MsgBoxStyle.Information, Info(ParaSet.info_Text.提示))
        End Try
    End Sub

    Private Sub Linguister()
        ' A value of 0 selects the Chinese captions. Any other value selects English.
        If NorleNix.Common.InitValue(1) = 0 Then
            GroupBox3.Text = "电压"
            GroupBox2.Text = "欠压保护"
            CheckBox1.Text = "过压保护"
            EditConfig_1.CName = "额定电压"
            EditConfig_2.CName = "阈值"
            EditConfig_3.CName = "返回值"
            EditConfig_4.CName = "延时值"
            EditConfig_5.CName = "阈值"
            EditConfig_6.CName = "返回值"
            EditConfig_7.CName = "延时值"
        Else

            GroupBox3.Text = "Voltage"
            GroupBox2.Text = "Under Voltage"
            CheckBox1.Text = "Over Voltage"
            EditConfig_1.CName = "Rated Voltage"
            EditConfig_2.CName = "Set Value"
            EditConfig_3.CName = "Return"
            EditConfig_4.CName = "Delay"
            EditConfig_5.CName = "Set Value"
            EditConfig_6.CName = "Return"
            EditConfig_7.CName = "Delay"
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' GroupBox1 is enabled only while the over-voltage check box is ticked.
        GroupBox1.Enabled = CheckBox1.Checked
    End Sub

    Private Sub EditConfig_2_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_2.CValueChange
        ' Integer division truncates the volts. With a rated voltage of 220 and a value of 83,
        ' 83*220 = 18260, and 18260\100 = 182, so the field shows "83%(182V)".
        EditConfig_2.CView = EditConfig_2.CValue & "%" & "(" & (EditConfig_2.CValue * EditConfig_1.CValue) \ 100 & "V" & ")"
    End Sub

    Private Sub EditConfig_3_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_3.CValueChange
        EditConfig_3.CView = EditConfig_3.CValue & "%" & "(" & (EditConfig_3.CValue * EditConfig_1.CValue) \ 100 & "V" & ")"
    End Sub

    Private Sub EditConfig_5_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_5.CValueChange
        EditConfig_5.CView = EditConfig_5.CValue & "%" & "(" & (EditConfig_5.CValue * EditConfig_1.CValue) \ 100 & "V" & ")"
    End Sub

    Private Sub EditConfig_6_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_6.CValueChange
        EditConfig_6.CView = EditConfig_6.CValue & "%" & "(" & (EditConfig_6.CValue * EditConfig_1.CValue) \ 100 & "V" & ")"
    End Sub

    Private Sub EditConfig_1_CValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditConfig_1.CValueChange
        ' A new rated voltage changes the volts for all four percentage fields, so each display is
        ' rebuilt here. The delay fields EditConfig_4 and EditConfig_7 are not percentages and
        ' stay as they are.
        EditConfig_2.CView = EditConfig_2.CValue & "%" & "(" & (EditConfig_2.CValue * EditConfig_1.CValue) \ 100 & "V" & ")"
        EditConfig_3.CView = EditConfig_3.CValue & "%" & "(" & (EditConfig_3.CValue * EditConfig_1.CValue) \ 100 & "V" & ")"
        EditConfig_5.CView = EditConfig_5.CValue & "%" & "(" & (EditConfig_5.CValue * EditConfig_1.CValue) \ 100 & "V" & ")"
        EditConfig_6.CView = EditConfig_6.CValue & "%" & "(" & (EditConfig_6.CValue * EditConfig_1.CValue) \ 100 & "V" & ")"
    End Sub

End Class
