''' <summary>
''' Clock and voltage calibration and the picture upload, against the simulated controller through
''' the menus and the ticks of HAT560_Main.
''' </summary>
Public Class HAT500CalibrationTests

    ''' <summary>
    ''' Pumps messages (the pages' own timers) until done holds or 3 seconds pass.
    ''' </summary>
    Private Shared Sub PumpUntil(ByVal done As Func(Of Boolean))
        ' The deadline caps the wait at about 3 seconds whether or not done ever holds; PumpUntil
        ' never fails by itself, so a caller that needs the condition asserts it again afterwards,
        ' as the clock test does.
        Dim t As Date = Now.AddSeconds(3)
        Do Until done() Or Now > t
            ' DoEvents lets the pages' WinForms timers fire on this thread, and the short sleep
            ' keeps the loop from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' The text of Mono's message box, kept in its private field.
    ''' </summary>
    Private Shared Function MsgText(ByVal f As Form) As String
        ' GetField returns Nothing if the running message box has no such private field, and the
        ' GetValue call then throws, so this helper works only with that message box form.
        Return f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>
    ''' Runs n ticks while any message box that opens is closed; returns the texts shown.
    ''' </summary>
    Private Shared Function TicksClosingBoxes(ByVal n As Integer) As List(Of String)
        Dim seen As New List(Of String)
        ' The timer is declared before the lambda so the lambda can restart the very timer
        ' WhenOpen returns.
        Dim t As Timer = Nothing
        Dim act As Action(Of Form) = Sub(f)
                                         seen.Add(MsgText(f))
                                         f.Close()
                                         ' Restarting after each close lets boxes that open later
                                         ' within the same ticks be recorded too, in the order
                                         ' shown.
                                         t.Start()
                                     End Sub
        t = WhenOpen(Function(f) f.GetType().Name = "MessageBoxForm", act)
        Try
            HatApp.Ticks(n)
        Finally
            ' Stopping in Finally keeps this watcher from closing boxes that belong to a later
            ' step, even when a tick throws.
            t.Stop()
        End Try
        Return seen
    End Function

    ''' <summary>
    ''' Answers the password dialog, once it opens, with pw and OK.
    ''' </summary>
    Private Shared Function AnswerPassword(ByVal pw As String) As Timer
        ' Find searches nested controls too; the returned timer must be stopped by the caller once
        ' the prompt has been answered.
        Return WhenOpen(Function(f) TypeOf f Is NorleNix.InPW, Sub(f)
                                                                  CType(f.Controls.Find("TextBox1", True)(0), TextBox).Text = pw
                                                                  Click(f, "Button1")
                                                              End Sub)
    End Function

    ''' <summary>
    ''' Opens the voltage calibration page of the HAT520N and waits until it shows the live data.
    ''' </summary>
    Private Shared Function OpenVoltPage(ByVal link As SimPort) As HAT500.Frm_Calibrate_VoltCurrent520
        HatApp.Main()
        HatApp.ChooseModel("HAT520N")
        HatApp.ChoosePort(link.PortName)
        HatApp.Main().VoltCalibrateToolStripMenuItem.PerformClick()
        HatApp.Ticks(12)
        Dim page As HAT500.Frm_Calibrate_VoltCurrent520 = HAT500.My.MyProject.Forms.Frm_Calibrate_VoltCurrent520
        ' Both parts are checked on each turn: the live reading 228 and an enabled Button1
        ' together mean the page has its data.
        PumpUntil(Function() page.Label7.Text = "228" And page.Button1.Enabled)
        ' The factor test's arithmetic depends on this seeded factor of 998 together with the
        ' reading of 228.
        Assert.Equal(998, CInt(HAT500.Define.JZSJData(6)))
        Return page
    End Function

    <Fact>
    Public Sub Clock_page_shows_the_BQ3H_clock_and_writes_the_PC_time()
        ' OperatePower is shared state, so it is saved here and restored in Finally for the tests
        ' that follow.
        Dim power As Byte = NorleNix.Common.OperatePower
        Using link As New SimPort("bq3h.txt")
            Try
                NorleNix.Common.OperatePower = 4
                HatApp.Main()
                HatApp.ChooseModel("BQ3H")
                HatApp.ChoosePort(link.PortName)
                HatApp.Main().ClockToolStripMenuItem.PerformClick()
                HatApp.Ticks(12)
                Dim page As HAT500.Frm_Calibrate_DataTime = HAT500.My.MyProject.Forms.Frm_Calibrate_DataTime
                PumpUntil(Function() page.Time_Label.Text = "08:30:45")
                ' The weekday suffix on the date depends on the language that InitValue(1)
                ' selects.
                Assert.Equal("2026-11-15" & If(NorleNix.Common.InitValue(1) = 0, "(二)", "(TUE)"), page.Date_Label.Text)
                Assert.Equal("08:30:45", page.Time_Label.Text)

                ' The controller holds whole seconds, so the written time can fall just before the
                ' click; moving the lower bound back one second keeps InRange from failing for
                ' that reason.
                Dim before As Date = Now.AddSeconds(-1)
                page.PCTime_Command.PerformClick()
                HatApp.Ticks(1)
                Dim after As Date = Now
                ' A cleared WriteJZData after one tick shows the queued write has been sent.
                Assert.Equal(0UI, CUInt(NorleNix.Common.ComCmd.WriteJZData))
                ' The controller keeps each as two decimal digits, tens in the high byte.
                Dim r() As Integer = link.Sim.Registers.Skip(&H80).Take(7).Select(Function(w) (w >> 8) * 10 + (w And &HFF)).ToArray()
                ' Each word decodes as high byte × 10 plus low byte; for example &H0206 gives 2 ×
                ' 10 + 6 = 26, which becomes the year 2026 once 2000 is added.
                Dim written As New Date(2000 + r(0), r(1), r(2), r(3), r(4), r(5))
                Assert.InRange(written, before, after)
                ' The seventh word is the weekday in DayOfWeek numbering, with Sunday as 0.
                Assert.Equal(CInt(written.DayOfWeek), r(6))
                ' The page reads it back as it was written.
                HatApp.Ticks(12)
                ' Matching on the date and the opening bracket accepts the weekday suffix in
                ' either language.
                PumpUntil(Function() page.Date_Label.Text.StartsWith(written.ToString("yyyy-MM-dd(")))
                Assert.StartsWith(written.ToString("yyyy-MM-dd("), page.Date_Label.Text)
                ' InvariantCulture fixes the time separator, so the expected text does not depend
                ' on the machine's culture.
                Assert.Equal(written.ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture), page.Time_Label.Text)
            Finally
                NorleNix.Common.OperatePower = power
                ' The model goes back to HAT520N so later tests do not start on BQ3H.
                HatApp.ChooseModel("HAT520N")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Voltage_factor_is_written_at_its_slot_and_one_out_of_range_is_refused()
        Dim power As Byte = NorleNix.Common.OperatePower
        Using link As New SimPort("hat520n.txt")
            Try
                NorleNix.Common.OperatePower = 4
                Dim page As HAT500.Frm_Calibrate_VoltCurrent520 = OpenVoltPage(link)
                ' Button1: reading RealTimeData(5) = 228, factor JZSJData(6) = 998, slot 2006.
                page.NumericUpDown1.Value = 230
                page.Button1.PerformClick()
                HatApp.Ticks(1)
                Assert.Equal(1007, CInt(link.Sim.Registers(2006)))   ' 230 × 998 ÷ 228 = 1006.8

                ' 300 × 998 ÷ 228 = 1313: refused with its message, nothing queued or written.
                Dim regs() As UInt16 = link.Sim.Registers.Skip(2000).Take(14).ToArray()
                Dim text As String = Nothing
                ' The refusal shows a modal box while PerformClick runs; this watcher records the
                ' box's text and closes it so the click can return.
                Dim t As Timer = WhenOpen(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f)
                                                                                               text = MsgText(f)
                                                                                               f.Close()
                                                                                           End Sub)
                Try
                    page.NumericUpDown1.Value = 300
                    page.Button1.PerformClick()
                Finally
                    t.Stop()
                End Try
                Assert.Equal(HAT500.Common.Info(HAT500.ParaSet.info_Text.误差太大_不能写入), text)
                Assert.Equal(0UI, CUInt(NorleNix.Common.ComCmd.WriteJZData))
                ' The extra ticks give a wrongly queued write the chance to run; slots 2000 to
                ' 2013 must still equal the snapshot.
                HatApp.Ticks(12)
                Assert.Equal(regs, link.Sim.Registers.Skip(2000).Take(14).ToArray())
            Finally
                NorleNix.Common.OperatePower = power
                ' Opening the timers page from the menu takes the main window off the calibration
                ' page before the link is disposed.
                HatApp.Main().TimersToolStripMenuItem.PerformClick()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' State 10 writes only with the calibration rights (a Technician1 password is not enough and
    ''' drops the request) and skips the &amp;HFFFF entries of a batch.
    ''' </summary>
    <Fact>
    Public Sub Calibration_write_needs_its_rights_and_skips_unused_slots()
        Dim power As Byte = NorleNix.Common.OperatePower
        Using link As New SimPort("hat520n.txt")
            Try
                NorleNix.Common.OperatePower = 4
                Dim page As HAT500.Frm_Calibrate_VoltCurrent520 = OpenVoltPage(link)
                Dim regs() As UInt16 = link.Sim.Registers.Skip(2000).Take(14).ToArray()
                ' The order matters: the first password must leave the slots untouched, and the
                ' check after the loop sees only what the second password wrote.
                For Each pw As String In {NorleNix.Common.OperatePW(0, 0), NorleNix.Common.OperatePW(1, 0)}
                    ' Rights are reset to 0 on each pass, so only the typed password decides.
                    NorleNix.Common.OperatePower = 0
                    Dim t As Timer = AnswerPassword(pw)
                    Try
                        page.Button8.PerformClick()   ' supply 1 back to 1000: slots 0-2 and 6-8
                        HatApp.Ticks(1)
                    Finally
                        t.Stop()
                    End Try
                    Assert.Equal(0UI, CUInt(NorleNix.Common.ComCmd.WriteJZData))
                    If pw = NorleNix.Common.OperatePW(0, 0) Then
                        Assert.Equal(regs, link.Sim.Registers.Skip(2000).Take(14).ToArray())
                    End If
                Next
                For k = 0 To 13
                    ' Slots 0 to 2 and 6 to 8 must read 1000, and every other slot must keep its
                    ' snapshot value, since the batch marks those entries &HFFFF; for example,
                    ' slot 3 must still equal regs(3).
                    Assert.Equal(If(k <= 2 Or (k >= 6 And k <= 8), 1000, CInt(regs(k))), CInt(link.Sim.Registers(2000 + k)))
                Next
            Finally
                NorleNix.Common.OperatePower = power
                HatApp.Main().TimersToolStripMenuItem.PerformClick()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Picture_lands_in_the_controller_picture_memory()
        Dim power As Byte = NorleNix.Common.OperatePower
        Using link As New SimPort("hat520n.txt")
            Try
                NorleNix.Common.OperatePower = 4
                Dim f As HAT500.FrmMain = HatApp.Main()
                HatApp.ChoosePort(link.PortName)
                HatApp.Ticks(12)
                ' The dark pixels sit at the corners and inside the 132 × 64 picture, so the row
                ' and column mapping is checked at both ends.
                Dim dark() As Point = {New Point(0, 0), New Point(5, 9), New Point(70, 33), New Point(131, 63)}
                Dim pic As New Bitmap(132, 64)
                For Each p As Point In dark
                    pic.SetPixel(p.X, p.Y, Color.Black)
                Next
                ' A wrong password: nothing is written and nothing said.
                NorleNix.Common.OperatePower = 0
                Dim t As Timer = AnswerPassword("wrong")
                f.SendPicture(pic)
                ' A wrong password must give no box at all, a cleared WritePicture and an
                ' untouched picture memory.
                Dim said As List(Of String) = TicksClosingBoxes(12)
                t.Stop()
                Assert.Empty(said)
                Assert.False(NorleNix.Common.ComCmd.WritePicture)
                Assert.Empty(link.Sim.Picture)
                NorleNix.Common.OperatePower = 4
                f.SendPicture(pic)
                Dim shown As List(Of String) = TicksClosingBoxes(12)
                Assert.Equal({HAT500.Common.Info(HAT500.ParaSet.info_Text.模块配置写入完成)}, shown)
                Assert.False(NorleNix.Common.ComCmd.WritePicture)

                ' The 64 rows pack into 8 bands of 132 column bytes, with bit y Mod 8 set; for
                ' example, pixel (5, 9) is byte 1 × 132 + 5 = 137 with value 2, and pixel (131,
                ' 63) is byte 1055 with value 128.
                Dim got() As Byte = link.Sim.PictureBytes(HAT500.Define.AddrPic, 8 * 132)
                Assert.Equal(HAT500.Define.PicData.Cast(Of Byte)().ToArray(), got)
                For Each p As Point In dark
                    Assert.Equal(1 << (p.Y Mod 8), CInt(got((p.Y \ 8) * 132 + p.X)))
                Next
                ' Each dark pixel falls in its own byte, so exactly four nonzero bytes prove that
                ' nothing else was set.
                Assert.Equal(dark.Length, got.Count(Function(b) b <> 0))
                ' Font-sized data, past 65535 hex characters, is written whole, though two replies in
                ' each of the first two chunks come spoiled: each chunk has its own three tries.
                link.Line.SpoilNext(0, 1, 3, 4)
                ' 33000 bytes make 66000 hex characters; the values cycle with period 251, so a
                ' chunk written at the wrong offset would not match.
                Dim font() As Byte = Enumerable.Range(0, 33000).Select(Function(i) CByte(i Mod 251)).ToArray()
                Dim hexText As String = String.Concat(font.Select(Function(b) b.ToString("X2")))
                Assert.True(HAT500.Common.ReadWriteZiKu(0, 10, &H100000UL, hexText.Length, hexText))
                Assert.Equal(font, link.Sim.PictureBytes(&H100000UI, font.Length))
            Finally
                NorleNix.Common.OperatePower = power
            End Try
        End Using
    End Sub
End Class
