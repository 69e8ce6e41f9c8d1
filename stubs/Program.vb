' Stand-in for the ATS controller (a device): the console start. Filled by the stubs issue.
Module Program
    Sub Main(ByVal args() As String)
    End Sub
End Module
