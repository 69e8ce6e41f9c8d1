' Stand-in for the ATS controller (a device): the console start. It serves the controller seeded
' from the first argument on standard input and output, or on the port or pty the second names.
Module Program
    Sub Main(ByVal args() As String)
        Dim sim As New Controller(args(0))
        If args.Length > 1 Then
            Using port As IO.FileStream = Controller.OpenPort(args(1))
                sim.Serve(port, port)
            End Using
        Else
            sim.Serve(Console.OpenStandardInput(), Console.OpenStandardOutput())
        End If
    End Sub
End Module
