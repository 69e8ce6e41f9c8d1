Imports NorleNix

Public Class NorleNixTests

    <Fact>
    Public Sub Crc_of_a_known_frame()
        ' The CRC registers must be seeded with FFFF before each frame, and Calc_CRC folds in one
        ' byte per call. For 01 03 00 00 00 01 the result is 0A84, with CRCL holding the low byte.
        Common.CRCH = &HFF : Common.CRCL = &HFF
        For Each b As Byte In New Byte() {1, 3, 0, 0, 0, 1}
            Common.Calc_CRC(b)
        Next
        Assert.Equal(&H84, CInt(Common.CRCL))
        Assert.Equal(&HA, CInt(Common.CRCH))
    End Sub

    <Fact>
    Public Sub Texts_follow_the_language()
        ' GetDisplayStr picks the simplified, traditional or English array by Common.Language.
        ' Index 1 is past these one-entry arrays and gives "******".
        Dim c() As String = {"一"}, tw() As String = {"壹"}, e() As String = {"one"}
        Try
            Common.Language = Common._Language.简体中文
            Assert.Equal("一", Common.GetDisplayStr(c, tw, e, 0))
            Assert.Equal("提示", Common.Info(Common.info_Text.提示))
            Common.Language = Common._Language.繁体中文
            Assert.Equal("壹", Common.GetDisplayStr(c, tw, e, 0))
            Common.Language = Common._Language.英文
            Assert.Equal("one", Common.GetDisplayStr(c, tw, e, 0))
            Assert.Equal("Info", Common.Info(Common.info_Text.提示))
            Assert.Equal("******", Common.GetDisplayStr(c, tw, e, 1))
        Finally
            ' Language is shared state, so it is set back to simplified Chinese for the other
            ' tests.
            Common.Language = Common._Language.简体中文
        End Try
    End Sub

    <Fact>
    Public Sub Controller_type_by_code()
        ' Code &H229 maps to BQ1, while &H208 gives an empty string.
        Assert.Equal("BQ1", Common.getContrType(&H229))
        Assert.Equal("", Common.getContrType(&H208))
    End Sub

    ''' <summary>
    ''' Types the password into the dialog shown by ShowDialog, presses OK or Cancel, and returns
    ''' the rights that follow.
    ''' </summary>
    Private Function Rights(ByVal typed As String, Optional ByVal cancel As Boolean = False) As Byte
        Using dlg As New InPW
            ' ShowDialog blocks until the dialog closes, so the timer that fills in the box and
            ' presses the button must be armed first. It then fires from the dialog's own message
            ' loop.
            WhenOpen(Function(f) TypeOf f Is InPW,
                     Sub(f)
                         f.Controls("TextBox1").Text = typed
                         Click(f, IIf(cancel, "Button2", "Button1"))
                     End Sub)
            dlg.ShowDialog()
        End Using
        ' OperatePower is read after the dialog is gone, so it holds whatever the OK or Cancel
        ' handler left.
        Return Common.OperatePower
    End Function

    <Fact>
    Public Sub Password_dialog_grants_rights()
        Common.OperatePW(0, 0) = "t1pass" : Common.OperatePW(0, 1) = "t2pass" : Common.OperatePW(1, 0) = "engpass"
        Assert.Equal(2, CInt(Rights("t1pass")))
        Assert.Equal(3, CInt(Rights("t2pass")))
        Assert.Equal(4, CInt(Rights("engpass")))
        ' Cancel leaves the rights from the previous call, 4, unchanged, while a wrong password
        ' confirmed with OK drops them to 0.
        Assert.Equal(4, CInt(Rights("wrong", cancel:=True)))
        Assert.Equal(0, CInt(Rights("wrong")))
    End Sub

    ''' <summary>
    ''' debugPrint does not create Log.txt and only appends to one that exists. With the second
    ''' argument True it also writes Error.txt, creating it, and still appends to Log.txt.
    ''' </summary>
    <Fact>
    Public Sub DebugPrint_appends_to_an_existing_log_only_and_an_exception_also_to_Error_txt()
        Dim log As String = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\Log.txt"
        Dim errors As String = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\Error.txt"
        Try
            If IO.File.Exists(log) Then IO.File.Delete(log)
            If IO.File.Exists(errors) Then IO.File.Delete(errors)
            Common.debugPrint("first")
            Assert.False(IO.File.Exists(log))
            IO.File.WriteAllText(log, "old" & vbCrLf)
            Common.debugPrint("second")
            Assert.Equal("old" & vbCrLf & "second" & vbCrLf, IO.File.ReadAllText(log))
            Common.debugPrint("failed", True)
            Assert.Equal("failed" & vbCrLf, IO.File.ReadAllText(errors))
            Assert.Equal("old" & vbCrLf & "second" & vbCrLf & "failed" & vbCrLf, IO.File.ReadAllText(log))
        Finally
            If IO.File.Exists(log) Then IO.File.Delete(log)
            If IO.File.Exists(errors) Then IO.File.Delete(errors)
        End Try
    End Sub

    <Fact>
    Public Sub SetLanguage_refuses_an_unknown_culture()
        Using f As New Form
            Assert.False(LanguageHelper.SetLanguage("xx-no-such", f))
        End Using
    End Sub
End Class
