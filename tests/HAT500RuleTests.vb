''' <summary>
''' The rules HAT500's jobs rest on: time texts, bits, word conversions, hex dumps, saved
''' configuration names, the LED and switch pictures, the event texts and the settings names.
''' </summary>
Public Class HAT500RuleTests

    ''' <summary>
    ''' Zero-valued parts are dropped, but the space after the last kept unit stays: 120 gives "2m "
    ''' and 86400 gives "1d ". 3605 is 1h 0m 5s, so the minutes vanish from the middle. The second
    ''' argument scales the count first: 125 × 0.1 gives 12.5s.
    ''' </summary>
    <Fact>
    Public Sub DisTime_drops_zero_parts()
        Assert.Equal("45s", HAT500.Common.DisTime(45))
        Assert.Equal("2m ", HAT500.Common.DisTime(120))
        Assert.Equal("2m 5s", HAT500.Common.DisTime(125))
        Assert.Equal("1h 2m 5s", HAT500.Common.DisTime(3725))
        Assert.Equal("1h 5s", HAT500.Common.DisTime(3605))
        Assert.Equal("1d 1h 1m 1s", HAT500.Common.DisTime(90061))
        Assert.Equal("1d ", HAT500.Common.DisTime(86400))
        Assert.Equal("12.5s", HAT500.Common.DisTime(125, 0.1D))
    End Sub

    ''' <summary>
    ''' Only the low four bits of the bit number count, so bit 19 acts as bit 3 (value 8) and bit 17
    ''' acts as bit 1. BitDataN reads that bit from the word of Define.BitData at the given index.
    ''' </summary>
    <Fact>
    Public Sub Bits_are_set_and_read_by_their_low_four_bits()
        Assert.Equal(8, CInt(HAT500.Common.BitSet(True, 0, 3)))
        Assert.Equal(&HFE, CInt(HAT500.Common.BitSet(False, &HFF, 0)))
        Assert.Equal(8, CInt(HAT500.Common.BitSet(True, 0, 19)))
        Assert.True(HAT500.Common.BitState(&H8000, 15))
        Assert.False(HAT500.Common.BitState(&H8000, 14))
        Assert.True(HAT500.Common.BitState(2, 17))
        HAT500.Define.BitData = New UInt16() {0, &H10}
        Assert.True(HAT500.Common.BitDataN(1, 4))
        Assert.False(HAT500.Common.BitDataN(1, 5))
        Assert.False(HAT500.Common.BitDataN(0, 4))
    End Sub

    ''' <summary>
    ''' The conversions reinterpret the 16 bits instead of clamping: 65535 is -1 and 32768 is
    ''' Short.MinValue, while -1 goes back to 65535.
    ''' </summary>
    <Fact>
    Public Sub Words_convert_between_signed_and_unsigned()
        Assert.Equal(CShort(-1), HAT500.Common.Cint16(65535))
        Assert.Equal(Short.MinValue, HAT500.Common.Cint16(32768))
        Assert.Equal(32767S, HAT500.Common.Cint16(32767))
        Assert.Equal(65535US, HAT500.Common.Cuint16(-1))
        Assert.Equal(5US, HAT500.Common.Cuint16(5))
    End Sub

    ''' <summary>
    ''' Each byte is written as a space followed by two uppercase hex digits, and Nothing yields an
    ''' empty string.
    ''' </summary>
    <Fact>
    Public Sub Bytes_show_as_spaced_hex()
        Assert.Equal(" 01 AB", HAT500.Common.ByteArray2HexString(New Byte() {1, &HAB}))
        Assert.Equal("", HAT500.Common.ByteArray2HexString(Nothing))
    End Sub

    ''' <summary>
    ''' The name comes from a ConName element in XML, trimmed of surrounding spaces, or else from a
    ''' ConName= line of key=value text. A file with neither gives Nothing.
    ''' </summary>
    <Fact>
    Public Sub Configuration_name_from_xml_text_or_neither()
        Dim f As String = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllText(f, "<Config><ConName> pump room </ConName></Config>")
            Assert.Equal("pump room", HAT500.Common.LoadConfigsName(f))
            IO.File.WriteAllText(f, "Model=HAT520N" & vbCrLf & "ConName=site2" & vbCrLf)
            Assert.Equal("site2", HAT500.Common.LoadConfigsName(f))
            IO.File.WriteAllText(f, "Model=HAT520N" & vbCrLf)
            Assert.Null(HAT500.Common.LoadConfigsName(f))
        Finally
            IO.File.Delete(f)
        End Try
    End Sub

    ''' <summary>
    ''' BitData(0) = 4 sets only bit 2, and image heights tell the pictures apart. A set bit shows
    ''' the 16-pixel LED. For a clear bit, a True fourth argument shows a 15-pixel picture, and
    ''' without it the box is hidden. The input picture is 14 pixels for a set bit and 13 for a
    ''' clear one.
    ''' </summary>
    <Fact>
    Public Sub Led_and_switch_pictures_follow_the_bit()
        HAT500.Define.BitData = New UInt16() {&H4}
        Using pic As New PictureBox
            HAT500.Common.SetLed(0, 2, pic)
            Assert.True(pic.Visible)
            Assert.Equal(16, pic.Image.Height)
            HAT500.Common.SetLed(0, 1, pic, True)
            Assert.Equal(15, pic.Image.Height)
            HAT500.Common.SetLed(0, 1, pic)
            Assert.False(pic.Visible)
            HAT500.Common.SetInput(0, 2, pic)
            Assert.Equal(14, pic.Image.Height)
            HAT500.Common.SetInput(0, 3, pic)
            Assert.Equal(13, pic.Image.Height)
        End Using
    End Sub

    ''' <summary>
    ''' InitValue(1) holds the language as "0" or "1", and the firmware version decides the text of
    ''' event 2, which differs between V2.8 and V2.9. Code 11 of Event_Type gives a single space,
    ''' and code 8 of Event_U2_Type gives an empty string.
    ''' </summary>
    <Fact>
    Public Sub Event_texts_follow_the_language_and_the_firmware()
        Dim lang As String = NorleNix.Common.InitValue(1)
        Dim ver As String = NorleNix.Common.ContrMonitorSofVersion
        Try
            NorleNix.Common.InitValue(1) = "0"
            NorleNix.Common.ContrMonitorSofVersion = "V2.8"
            Assert.Equal("A电源合闸失败", HAT500.Common.Event_Type(2))
            Assert.Equal("A电源过压", HAT500.Common.Event_U1_Type(0))
            Assert.Equal("负载过流", HAT500.Common.Event_U2_Type(5))
            NorleNix.Common.ContrMonitorSofVersion = "V2.9"
            Assert.Equal("A电源分闸", HAT500.Common.Event_Type(2))
            Assert.Equal(" ", HAT500.Common.Event_Type(11))
            NorleNix.Common.InitValue(1) = "1"
            Assert.Equal("A Power Open", HAT500.Common.Event_Type(2))
            Assert.Equal("A Power Normal", HAT500.Common.Event_U1_Type(7))
            Assert.Equal("Over Current", HAT500.Common.Event_U2_Type(5))
            Assert.Equal("", HAT500.Common.Event_U2_Type(8))
        Finally
            NorleNix.Common.InitValue(1) = lang
            NorleNix.Common.ContrMonitorSofVersion = ver
        End Try
    End Sub

    ''' <summary>
    ''' Each layout builds names and defaults as parallel arrays of equal length, so GetName(i)
    ''' names InitConfig(i). The BQ layout uses fixed indexes such as 15 and 54. The 520 layout
    ''' offsets from PY_System and counts back from Config_Count.
    ''' </summary>
    <Fact>
    Public Sub Settings_names_line_up_with_their_defaults_in_both_layouts()
        Dim lang As String = NorleNix.Common.InitValue(1)
        ' keep is the array reference that Finally puts back, so later tests see the defaults that
        ' were in place before.
        Dim keep() As UInt16 = HAT500.Define.InitConfig
        Try
            NorleNix.Common.InitValue(1) = "0"
            HAT500.Initial_Value.IndataConfig_Init()
            HAT500.Initial_Value.Fun_Name_init()
            Assert.Equal(HAT500.Define.InitConfig.Length, HAT500.Define.GetName.Length)
            Assert.Equal("额定电压", HAT500.Define.GetName(15))
            Assert.Equal(230, CInt(HAT500.Define.InitConfig(15)))
            Assert.Equal("停止位", HAT500.Define.GetName(54))
            Assert.Equal(2, CInt(HAT500.Define.InitConfig(54)))
            NorleNix.Common.InitValue(1) = "1"
            HAT500.Initial_Value.IndataConfig_Init520()
            HAT500.Initial_Value.Fun_Name_init520()
            Assert.Equal(HAT500.Define.InitConfig.Length, HAT500.Define.GetName.Length)
            Assert.Equal("Rated Voltage", HAT500.Define.GetName(HAT500.Define.PY_System + 1))
            Assert.Equal(230, CInt(HAT500.Define.InitConfig(HAT500.Define.PY_System + 1)))
            Assert.Equal("Module Address", HAT500.Define.GetName(HAT500.Define.Config_Count - 3))
            Assert.Equal(1, CInt(HAT500.Define.InitConfig(HAT500.Define.Config_Count - 3)))
        Finally
            NorleNix.Common.InitValue(1) = lang
            HAT500.Define.InitConfig = keep
        End Try
    End Sub
End Class
