''' <summary>
''' Calibrates twelve measured channels, plus two more, by recomputing each stored coefficient from
''' a target value the user enters. Load sets the shared ReadJZData flag and starts a timer. Each
''' tick copies live readings from RealTimeData and current coefficients from JZSJData into two
''' pairs of six-slot arrays, shows the readings, and enables the write buttons only while neither
''' communication error flag is set. Each write button scales the old coefficient by target over
''' reading and rejects anything outside 700 to 1300. It then fills the shared JZDataBuf and sets
''' the shared WriteJZData to a request code. Closing the form stops the timer and clears
''' ReadJZData.
''' </summary>
Public Class Frm_Calibrate_VoltCurrent520
    Private MainACSystem As UShort
    ''' <summary>
    ''' Snapshot of the latest readings, copied from RealTimeData on each tick. Volt1 and Volt2 each
    ''' get six slots in Load.
    ''' </summary>
    Public Structure ReadValue
        Dim Volt1() As UShort
        Dim Volt2() As UShort
    End Structure
    Private RValue As ReadValue
    ''' <summary>
    ''' Snapshot of the coefficients, copied from JZSJData on each tick. Its slots line up with
    ''' ReadValue, so reading n and coefficient n always form one pair in the write formulas.
    ''' </summary>
    Public Structure ReadXishu
        Dim Volt1() As UShort
        Dim Volt2() As UShort
    End Structure
    Private RXishu As ReadXishu
    ''' <summary>
    ''' Undoes what Load switched on, so no tick runs after the form is gone and the shared
    ''' ReadJZData flag is cleared.
    ''' </summary>
    Private Sub Frm_Calibrate_VoltCurrent520_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Timer1.Enabled = False
        NorleNix.Common.ComCmd.ReadJZData = False
    End Sub

    Private Sub Frm_Calibrate_VoltCurrent_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The timer and the shared read flag are switched on together, and FormClosed switches
        ' both off.
        Timer1.Enabled = True
        NorleNix.Common.ComCmd.ReadJZData = True
        ' The four arrays must exist before the first tick writes into them. Until that tick runs
        ' they hold zeros, so every write formula gives 0 × target ÷ 2 = 0 and is refused by the
        ' range check.
        ReDim RValue.Volt1(5)
        ReDim RValue.Volt2(5)
        ReDim RXishu.Volt1(5)
        ReDim RXishu.Volt2(5)

        Exit Sub
    End Sub

    ''' <summary>
    ''' Refreshes the snapshots the click handlers compute from, so a single-channel or batch write
    ''' uses the reading and coefficient of the last tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' Source order differs from slot order: Volt1 slots 0-2 come from RealTimeData 8-10 and
        ' slots 3-5 from 5-7.
        RValue.Volt1(0) = RealTimeData(8)
        RValue.Volt1(1) = RealTimeData(9)
        RValue.Volt1(2) = RealTimeData(10)
        RValue.Volt1(3) = RealTimeData(5)
        RValue.Volt1(4) = RealTimeData(6)
        RValue.Volt1(5) = RealTimeData(7)

        ' Volt2 follows the same pattern: slots 0-2 from RealTimeData 19-21 and slots 3-5 from
        ' 16-18.
        RValue.Volt2(0) = RealTimeData(19)
        RValue.Volt2(1) = RealTimeData(20)
        RValue.Volt2(2) = RealTimeData(21)
        RValue.Volt2(3) = RealTimeData(16)
        RValue.Volt2(4) = RealTimeData(17)
        RValue.Volt2(5) = RealTimeData(18)

        ' Volt1 coefficients come from JZSJData 0-2 and 6-8. Each single-channel button's request
        ' code is 2000 plus that JZSJData index; for example Volt1(0) is index 0 and code 2000,
        ' and Volt1(3) is index 6 and code 2006.
        RXishu.Volt1(0) = JZSJData(0)
        RXishu.Volt1(1) = JZSJData(1)
        RXishu.Volt1(2) = JZSJData(2)
        RXishu.Volt1(3) = JZSJData(6)

        RXishu.Volt1(4) = JZSJData(7)
        RXishu.Volt1(5) = JZSJData(8)

        ' Volt2 coefficients come from JZSJData 3-5 and 9-11, so codes 2003-2005 and 2009-2011
        ' belong to these slots.
        RXishu.Volt2(0) = JZSJData(3)
        RXishu.Volt2(1) = JZSJData(4)
        RXishu.Volt2(2) = JZSJData(5)
        RXishu.Volt2(3) = JZSJData(9)

        RXishu.Volt2(4) = JZSJData(10)
        RXishu.Volt2(5) = JZSJData(11)

        ' Labels 7-9 show Volt1 slots 3-5 and labels 10-12 show slots 0-2. The matching target
        ' inputs are NumericUpDown1-3 and NumericUpDown4-6.
        Label7.Text = RValue.Volt1(3)
        Label8.Text = RValue.Volt1(4)
        Label9.Text = RValue.Volt1(5)

        Label10.Text = RValue.Volt1(0)
        Label11.Text = RValue.Volt1(1)
        Label12.Text = RValue.Volt1(2)

        ' Volt2 labels run backwards: Label18-16 show slots 3-5 and Label15-13 show slots 0-2.
        ' They pair with NumericUpDown12-10 and NumericUpDown9-7.
        Label18.Text = RValue.Volt2(3)
        Label17.Text = RValue.Volt2(4)
        Label16.Text = RValue.Volt2(5)

        Label15.Text = RValue.Volt2(0)
        Label14.Text = RValue.Volt2(1)
        Label13.Text = RValue.Volt2(2)

        ' These two readings are not kept in RValue. Button24 and Button23 read RealTimeData(27)
        ' and (28) directly, together with JZSJData(12) and (13).
        Label30.Text = RealTimeData(27)
        Label29.Text = RealTimeData(28)

        ' If either error flag is set, every write button is disabled, so no write can start from
        ' this form. The check runs again on each tick, so the buttons come back once both flags
        ' are clear.
        If NorleNix.Common.ComData_Err Or NorleNix.Common.Com_Err Then
            Button1.Enabled = False
            Button2.Enabled = False
            Button3.Enabled = False
            Button4.Enabled = False
            Button5.Enabled = False
            Button6.Enabled = False
            Button7.Enabled = False
            Button8.Enabled = False
            Button9.Enabled = False
            Button10.Enabled = False
            Button11.Enabled = False
            Button12.Enabled = False
            Button13.Enabled = False
            Button14.Enabled = False
            Button15.Enabled = False
            Button16.Enabled = False
            Button23.Enabled = False
            Button24.Enabled = False
        Else
            Button1.Enabled = True
            Button2.Enabled = True
            Button3.Enabled = True
            Button4.Enabled = True
            Button5.Enabled = True
            Button6.Enabled = True
            Button7.Enabled = True
            Button8.Enabled = True
            Button9.Enabled = True
            Button10.Enabled = True
            Button11.Enabled = True
            Button12.Enabled = True
            Button13.Enabled = True
            Button14.Enabled = True
            Button15.Enabled = True
            Button16.Enabled = True
            Button23.Enabled = True
            Button24.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Computes a new coefficient for Volt1 slot 3 as target × old coefficient ÷ reading. With
    ''' target 220, coefficient 1000 and reading 200 the result is 1100, which is inside the limits
    ''' and is written. A reading of 100 would give 2200 and be refused.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' A nonzero WriteJZData means a request is already set. Each handler here then returns at
        ' once instead of replacing JZDataBuf while that request stands.
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try

            ' Single-channel writes use a one-element buffer, while the batch buttons use twelve
            ' elements.
            ReDim JZDataBuf(0)
            ' The divisor Abs(reading - 1) + 1 equals the reading for any reading of 1 or more.
            ' For a reading of 0 it becomes 2, so a dead channel never divides by zero.
            JZDataBuf(0) = NumericUpDown1.Value * RXishu.Volt1(3) / (Math.Abs(RValue.Volt1(3) - 1) + 1)
            ' Only results from 700 to 1300 inclusive pass. Anything else shows the message and
            ' leaves WriteJZData unchanged at zero.
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            ' The code is set only after the buffer is filled. 2006 is 2000 plus JZSJData index 6,
            ' the source of RXishu.Volt1(3).
            NorleNix.Common.ComCmd.WriteJZData = 2006
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Same steps as Button1, for Volt1 slot 4: NumericUpDown2, JZSJData index 7, code 2007.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown2.Value * RXishu.Volt1(4) / (Math.Abs(RValue.Volt1(4) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2007
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))

        End Try


    End Sub

    ''' <summary>
    ''' Same steps for Volt1 slot 5: NumericUpDown3, JZSJData index 8, code 2008.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown3.Value * RXishu.Volt1(5) / (Math.Abs(RValue.Volt1(5) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2008
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try
    End Sub

    ''' <summary>
    ''' Same steps for Volt1 slot 0: NumericUpDown4, JZSJData index 0. Code 2000 is also what the
    ''' batch buttons set; only the buffer length differs.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown4.Value * RXishu.Volt1(0) / (Math.Abs(RValue.Volt1(0) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2000
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try

    End Sub

    ''' <summary>
    ''' Same steps for Volt1 slot 1: NumericUpDown5, JZSJData index 1, code 2001.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown5.Value * RXishu.Volt1(1) / (Math.Abs(RValue.Volt1(1) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2001
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try

    End Sub

    ''' <summary>
    ''' Same steps for Volt1 slot 2: NumericUpDown6, JZSJData index 2, code 2002.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown6.Value * RXishu.Volt1(2) / (Math.Abs(RValue.Volt1(2) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2002
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Fills all twelve buffer positions in JZSJData order and requests code 2000. It puts 1000 in
    ''' the six Volt1 positions (0-2, 6-8) and &amp;HFFFF in the six Volt2 positions. The values are
    ''' fixed, so no range check applies.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(11)

            JZDataBuf(0) = 1000
            JZDataBuf(1) = 1000
            JZDataBuf(2) = 1000

            JZDataBuf(3) = &HFFFF
            JZDataBuf(4) = &HFFFF
            JZDataBuf(5) = &HFFFF

            JZDataBuf(6) = 1000
            JZDataBuf(7) = 1000
            JZDataBuf(8) = 1000

            JZDataBuf(9) = &HFFFF
            JZDataBuf(10) = &HFFFF
            JZDataBuf(11) = &HFFFF

            NorleNix.Common.ComCmd.WriteJZData = 2000
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Batch form of Buttons 1-6. It computes all six Volt1 coefficients with the same formula into
    ''' their JZSJData positions and puts &amp;HFFFF in the Volt2 positions.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(11)
            ' Positions 0-2 take NumericUpDown4-6 and positions 6-8 take NumericUpDown1-3,
            ' matching the JZSJData indices the timer reads Volt1 from.
            JZDataBuf(0) = NumericUpDown4.Value * RXishu.Volt1(0) / (Math.Abs(RValue.Volt1(0) - 1) + 1)
            JZDataBuf(1) = NumericUpDown5.Value * RXishu.Volt1(1) / (Math.Abs(RValue.Volt1(1) - 1) + 1)
            JZDataBuf(2) = NumericUpDown6.Value * RXishu.Volt1(2) / (Math.Abs(RValue.Volt1(2) - 1) + 1)

            JZDataBuf(3) = &HFFFF
            JZDataBuf(4) = &HFFFF
            JZDataBuf(5) = &HFFFF

            JZDataBuf(6) = NumericUpDown1.Value * RXishu.Volt1(3) / (Math.Abs(RValue.Volt1(3) - 1) + 1)
            JZDataBuf(7) = NumericUpDown2.Value * RXishu.Volt1(4) / (Math.Abs(RValue.Volt1(4) - 1) + 1)
            JZDataBuf(8) = NumericUpDown3.Value * RXishu.Volt1(5) / (Math.Abs(RValue.Volt1(5) - 1) + 1)

            JZDataBuf(9) = &HFFFF
            JZDataBuf(10) = &HFFFF
            JZDataBuf(11) = &HFFFF

            ' Only the computed positions are checked, because the &HFFFF fillers (65535) would
            ' always fail the upper limit. One channel out of range blocks the whole batch, so no
            ' partial request is made.
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Or JZDataBuf(1) < 700 Or JZDataBuf(1) > 1300 Or JZDataBuf(2) < 700 Or JZDataBuf(2) > 1300 Or JZDataBuf(6) < 700 Or JZDataBuf(6) > 1300 Or JZDataBuf(7) < 700 Or JZDataBuf(7) > 1300 Or JZDataBuf(8) < 700 Or JZDataBuf(8) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If

            NorleNix.Common.ComCmd.WriteJZData = 2000
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Same steps as Button1, for Volt2 slot 3: NumericUpDown12, JZSJData index 9, code 2009.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button16.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown12.Value * RXishu.Volt2(3) / (Math.Abs(RValue.Volt2(3) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2009
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Same steps for Volt2 slot 4: NumericUpDown11, JZSJData index 10, code 2010.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button15.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown11.Value * RXishu.Volt2(4) / (Math.Abs(RValue.Volt2(4) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2010
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Same steps for Volt2 slot 5: NumericUpDown10, JZSJData index 11, code 2011.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button14.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown10.Value * RXishu.Volt2(5) / (Math.Abs(RValue.Volt2(5) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2011
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Same steps for Volt2 slot 0: NumericUpDown9, JZSJData index 3, code 2003.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button13.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown9.Value * RXishu.Volt2(0) / (Math.Abs(RValue.Volt2(0) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2003
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Same steps for Volt2 slot 1: NumericUpDown8, JZSJData index 4, code 2004.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button12.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown8.Value * RXishu.Volt2(1) / (Math.Abs(RValue.Volt2(1) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2004
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try

    End Sub

    ''' <summary>
    ''' Same steps for Volt2 slot 2: NumericUpDown7, JZSJData index 5, code 2005.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button11.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)
            JZDataBuf(0) = NumericUpDown7.Value * RXishu.Volt2(2) / (Math.Abs(RValue.Volt2(2) - 1) + 1)
            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2005
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Mirror of Button8. It puts 1000 in the six Volt2 positions (3-5, 9-11) and &amp;HFFFF in the
    ''' Volt1 positions, then requests code 2000 with no range check.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button9.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        ReDim JZDataBuf(11)

        JZDataBuf(0) = &HFFFF
        JZDataBuf(1) = &HFFFF
        JZDataBuf(2) = &HFFFF

        JZDataBuf(3) = 1000
        JZDataBuf(4) = 1000
        JZDataBuf(5) = 1000

        JZDataBuf(6) = &HFFFF
        JZDataBuf(7) = &HFFFF
        JZDataBuf(8) = &HFFFF

        JZDataBuf(9) = 1000
        JZDataBuf(10) = 1000
        JZDataBuf(11) = 1000
        NorleNix.Common.ComCmd.WriteJZData = 2000

    End Sub

    ''' <summary>
    ''' Batch form for Volt2. Positions 3-5 come from NumericUpDown9-7 and positions 9-11 from
    ''' NumericUpDown12-10, with &amp;HFFFF elsewhere.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button10.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(11)

            JZDataBuf(0) = &HFFFF
            JZDataBuf(1) = &HFFFF
            JZDataBuf(2) = &HFFFF

            JZDataBuf(3) = NumericUpDown9.Value * RXishu.Volt2(0) / (Math.Abs(RValue.Volt2(0) - 1) + 1)
            JZDataBuf(4) = NumericUpDown8.Value * RXishu.Volt2(1) / (Math.Abs(RValue.Volt2(1) - 1) + 1)
            JZDataBuf(5) = NumericUpDown7.Value * RXishu.Volt2(2) / (Math.Abs(RValue.Volt2(2) - 1) + 1)

            JZDataBuf(6) = &HFFFF
            JZDataBuf(7) = &HFFFF
            JZDataBuf(8) = &HFFFF

            JZDataBuf(9) = NumericUpDown12.Value * RXishu.Volt2(3) / (Math.Abs(RValue.Volt2(3) - 1) + 1)
            JZDataBuf(10) = NumericUpDown11.Value * RXishu.Volt2(4) / (Math.Abs(RValue.Volt2(4) - 1) + 1)
            JZDataBuf(11) = NumericUpDown10.Value * RXishu.Volt2(5) / (Math.Abs(RValue.Volt2(5) - 1) + 1)

            ' All six computed Volt2 positions must pass, or nothing is requested. The filler
            ' positions are left out of the check, just as in Button7.
            If JZDataBuf(3) < 700 Or JZDataBuf(3) > 1300 Or JZDataBuf(4) < 700 Or JZDataBuf(4) > 1300 Or JZDataBuf(5) < 700 Or JZDataBuf(5) > 1300 Or JZDataBuf(9) < 700 Or JZDataBuf(9) > 1300 Or JZDataBuf(10) < 700 Or JZDataBuf(10) > 1300 Or JZDataBuf(11) < 700 Or JZDataBuf(11) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If

            NorleNix.Common.ComCmd.WriteJZData = 2000
        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try

    End Sub

    ''' <summary>
    ''' Calibrates the channel shown in Label30, using RealTimeData(27) and JZSJData(12) straight
    ''' from the shared arrays rather than the tick snapshots. It uses the same formula and limits;
    ''' code 2012 is 2000 plus 12.
    ''' </summary>
    Private Sub Button24_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button24.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)

            JZDataBuf(0) = NumericUpDown18.Value * JZSJData(12) / (Math.Abs(RealTimeData(27) - 1) + 1)

            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If

            NorleNix.Common.ComCmd.WriteJZData = 2012

        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub

    ''' <summary>
    ''' Calibrates the channel shown in Label29 with NumericUpDown17, RealTimeData(28) and
    ''' JZSJData(13). Code 2013 is 2000 plus 13.
    ''' </summary>
    Private Sub Button23_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button23.Click
        If NorleNix.Common.ComCmd.WriteJZData Then Exit Sub
        Try
            ReDim JZDataBuf(0)

            JZDataBuf(0) = NumericUpDown17.Value * JZSJData(13) / (Math.Abs(RealTimeData(28) - 1) + 1)

            If JZDataBuf(0) < 700 Or JZDataBuf(0) > 1300 Then
                MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
                Exit Sub
            End If
            NorleNix.Common.ComCmd.WriteJZData = 2013

        Catch ex As Exception
            MsgBox(Common.Info(ParaSet.info_Text.误差太大_不能写入), MsgBoxStyle.Information, Common.Info(ParaSet.info_Text.提示))
        End Try


    End Sub
End Class
