' Stand-in for the USB HID link (Windows DLLs): the two calls HAT500 makes. The HID device behind
' them is a simulated controller in this process, seeded from the file that ATS_SIM_SEED names.
Public Module UsbHid
    ''' <summary>
    ''' The controller behind the link, created on the first WriteReport; a test may set its own.
    ''' </summary>
    Public Device As Controller
    Private Pending() As Byte

    ''' <summary>
    ''' Hands one request frame to the device. The device answers whatever address byte arrives,
    ''' as the callers put a running counter there. Returns the bytes written, or 0 when there is no
    ''' device (no seed).
    ''' </summary>
    Public Function WriteReport(ByVal report() As Byte) As Integer
        If Device Is Nothing Then
            Dim seed As String = Environment.GetEnvironmentVariable("ATS_SIM_SEED")
            If String.IsNullOrEmpty(seed) OrElse Not IO.File.Exists(seed) Then Return 0
            Device = New Controller(seed)
        End If
        Pending = Device.Answer(report, True)
        Return report.Length
    End Function

    ''' <summary>
    ''' Copies the whole pending reply (as much as the buffer holds) into report and returns True;
    ''' False while there is none, so the caller waits until its timer fires.
    ''' </summary>
    Public Function ReadReport(ByVal report() As Byte) As Boolean
        If Pending Is Nothing Then Return False
        Array.Copy(Pending, report, Math.Min(Pending.Length, report.Length))
        Pending = Nothing
        Return True
    End Function
End Module
