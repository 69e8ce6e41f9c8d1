' Stand-in for the USB HID link (Windows DLLs): the calls HAT500 makes. Filled by the stubs issue.
Public Module UsbHid
    Public Function WriteReport(ByVal report() As Byte) As Integer
        Return 0
    End Function

    Public Function ReadReport(ByVal report() As Byte) As Boolean
        Return False
    End Function
End Module
