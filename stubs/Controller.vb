' Stand-in for the ATS controller (a device): its registers, coils, model info, event log and picture
' memory, and its answers to Modbus RTU request frames, computed from that state.
Imports System.IO
Imports System.Threading

''' <summary>
''' A simulated controller seeded from a text file, one fact a line ("#" starts a comment; numbers
''' are decimal or &amp;H hex): "model NAME VERSION", "addr N" (own address, 1 if absent), "reg START
''' v0 v1 ..." for consecutive holding registers, "fill START COUNT v0 v1 ..." for COUNT registers
''' that repeat the pattern, "coil START b0 b1 ...", "event w0 ... w17" for the next log position and
''' "newest P" (the newest position, the last event if absent).
''' </summary>
Public Class Controller
    Public Registers(65535) As UInt16
    Public Coils(63) As Boolean
    Public Model As String = ""
    Public Version As String = ""
    Public Address As Byte = 1
    ''' <summary>Event log entries of 18 words; position p is Events(p - 1).</summary>
    Public Events As New List(Of UInt16())
    ''' <summary>Position of the newest entry, 0 when the log is empty.</summary>
    Public Newest As Integer
    ''' <summary>Bytes written with function 10, by their 32-bit address.</summary>
    Public Picture As New Dictionary(Of UInt32, Byte)
    Private Worker As Thread
    Private Served As Stream
    Private Stopping As Boolean

    Public Sub New(ByVal seedFile As String)
        Dim newestSet As Boolean = False
        For Each line As String In File.ReadAllLines(seedFile)
            Dim t() As String = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If t.Length = 0 OrElse t(0).StartsWith("#") Then Continue For
            Select Case t(0)
                Case "model"
                    Model = t(1)
                    Version = If(t.Length > 2, t(2), "")
                Case "addr"
                    Address = Num(t(1))
                Case "reg"
                    For i = 2 To t.Length - 1 : Registers(Num(t(1)) + i - 2) = Num(t(i)) : Next
                Case "fill"
                    For i = 0 To Num(t(2)) - 1 : Registers(Num(t(1)) + i) = Num(t(3 + i Mod (t.Length - 3))) : Next
                Case "coil"
                    For i = 2 To t.Length - 1 : Coils(Num(t(1)) + i - 2) = Num(t(i)) <> 0 : Next
                Case "event"
                    Dim w(17) As UInt16
                    For i = 0 To 17 : w(i) = Num(t(i + 1)) : Next
                    Events.Add(w)
                Case "newest"
                    Newest = Num(t(1))
                    newestSet = True
                Case Else
                    Throw New InvalidDataException("Unknown seed fact: " & line)
            End Select
        Next
        If Not newestSet Then Newest = Events.Count
    End Sub

    Private Shared Function Num(ByVal s As String) As Integer
        ' Val reads "&HFFFF" as -1, so the mask keeps 16 bits.
        Return CInt(Val(s)) And &HFFFF
    End Function

    ''' <summary>
    ''' The 15 input registers: model name in 20 characters and version in 10, two characters a
    ''' register, high byte first, padded with spaces.
    ''' </summary>
    Public Function InputRegisters() As UInt16()
        Dim s As String = Model.PadRight(20).Substring(0, 20) & Version.PadRight(10).Substring(0, 10)
        Dim r(14) As UInt16
        For i = 0 To 14 : r(i) = (AscW(s(2 * i)) And &HFF) << 8 Or (AscW(s(2 * i + 1)) And &HFF) : Next
        Return r
    End Function

    ''' <summary>Picture memory from addr on, 0 where nothing was written.</summary>
    Public Function PictureBytes(ByVal addr As UInt32, ByVal count As Integer) As Byte()
        Dim r(count - 1) As Byte
        For i = 0 To count - 1 : Picture.TryGetValue(CUInt(addr + i), r(i)) : Next
        Return r
    End Function

    ''' <summary>
    ''' Length of the request frame that starts at f(s): 10 for function 9, 9 plus the data length
    ''' for function 10 (7 while its header is incomplete), 8 for the others; -1 for an unknown
    ''' function.
    ''' </summary>
    Private Shared Function FrameLength(ByVal f As IList(Of Byte), ByVal s As Integer) As Integer
        Select Case f(s + 1)
            Case 1, 3, 4, 5, 6, 12 : Return 8
            Case 9 : Return 10
            Case 10 : Return If(f.Count - s < 7, 7, 9 + f(s + 6))
            Case Else : Return -1
        End Select
    End Function

    ''' <summary>Modbus CRC-16 of the first n bytes; the frame carries its low byte first.</summary>
    Public Shared Function Crc(ByVal f As IList(Of Byte), ByVal n As Integer) As Integer
        Dim c As Integer = &HFFFF
        For i = 0 To n - 1
            c = c Xor f(i)
            For k = 0 To 7 : c = If((c And 1) = 1, (c >> 1) Xor &HA001, c >> 1) : Next
        Next
        Return c
    End Function

    Private Shared Function CrcOk(ByVal f() As Byte) As Boolean
        Dim c As Integer = Crc(f, f.Length - 2)
        Return f(f.Length - 2) = (c And &HFF) And f(f.Length - 1) = (c >> 8)
    End Function

    ''' <summary>
    ''' Answers one request frame with its reply frame, or Nothing for a wrong length or CRC, an
    ''' address other than 0 or its own, or a request it cannot serve. anyAddress answers every
    ''' address (the USB link carries a counter there). The reply starts with the request's address.
    ''' </summary>
    Public Function Answer(ByVal frame() As Byte, Optional ByVal anyAddress As Boolean = False) As Byte()
        If frame Is Nothing OrElse frame.Length < 4 OrElse FrameLength(frame, 0) <> frame.Length OrElse Not CrcOk(frame) Then Return Nothing
        If Not anyAddress AndAlso frame(0) <> 0 AndAlso frame(0) <> Address Then Return Nothing
        SyncLock Me
            Return Reply(frame)
        End SyncLock
    End Function

    Private Function Reply(ByVal f() As Byte) As Byte()
        Dim a As Integer = f(2) * 256 + f(3), n As Integer = f(4) * 256 + f(5)
        Dim r As New List(Of Byte) From {f(0), f(1)}
        Select Case f(1)
            Case 1 ' read coils, a bit a coil, low bit first
                If n < 1 Or a + n > Coils.Length Then Return Nothing
                r.Add((n + 7) \ 8)
                For i = 0 To n - 1 Step 8
                    Dim b As Integer = 0
                    For j = 0 To Math.Min(7, n - 1 - i)
                        If Coils(a + i + j) Then b = b Or (1 << j)
                    Next
                    r.Add(b)
                Next
            Case 3, 4 ' read holding or input registers
                Dim src() As UInt16 = If(f(1) = 3, Registers, InputRegisters())
                If n < 1 Or n > 125 Or a + n > src.Length Then Return Nothing
                r.Add(2 * n)
                For i = a To a + n - 1
                    r.Add(src(i) >> 8)
                    r.Add(src(i) And &HFF)
                Next
            Case 5 ' write a coil: &HFF00 sets it, 0 clears it
                If a >= Coils.Length Or (n <> &HFF00 And n <> 0) Then Return Nothing
                Coils(a) = (n = &HFF00)
                Return f.Clone()
            Case 6 ' write a register; a clock word (&H80 to &H86) is stored as two decimal digits, tens in the high byte
                Registers(a) = If(a >= &H80 And a <= &H86, (n \ 10) << 8 Or (n Mod 10), n)
                Return f.Clone()
            Case 9 ' picture command
                Return f.Clone()
            Case 10 ' picture data at a 32-bit address; the reply shows the bytes as hex characters
                Dim p As UInt32 = (CUInt(f(2)) << 24) Or (CUInt(f(3)) << 16) Or (CUInt(f(4)) << 8) Or f(5)
                For i = 0 To f(6) - 1 : Picture(CUInt(p + i)) = f(7 + i) : Next
                For i = 2 To 6 : r.Add(f(i)) : Next
                For Each b As Byte In PictureBytes(p, f(6))
                    r.AddRange(Text.Encoding.ASCII.GetBytes(b.ToString("X2")))
                Next
            Case 12 ' event log
                If a = &HFF And n = 0 Then
                    Events.Clear()
                    Newest = 0
                    Return f.Clone()
                ElseIf a = 0 And n = 0 Then
                    r.Add(2)
                    r.Add(Events.Count And &HFF)
                    r.Add(Newest And &HFF)
                ElseIf n = 1 And a < Events.Count Then
                    r.Add(36)
                    For Each w As UInt16 In Events(a)
                        r.Add(w >> 8)
                        r.Add(w And &HFF)
                    Next
                Else
                    Return Nothing
                End If
            Case Else
                Return Nothing
        End Select
        Dim c As Integer = Crc(r, r.Count)
        r.Add(c And &HFF)
        r.Add(c >> 8)
        Return r.ToArray()
    End Function

    ''' <summary>
    ''' Reads requests from input and writes each reply to output, until input ends or Stop. Bytes
    ''' before the first complete frame with a right CRC are dropped, so a broken frame is skipped.
    ''' </summary>
    Public Sub Serve(ByVal input As Stream, ByVal output As Stream)
        Dim buf As New List(Of Byte), chunk(511) As Byte, got As Integer
        Do Until Stopping
            Try
                got = input.Read(chunk, 0, chunk.Length)
            Catch ex As Exception
                Exit Do
            End Try
            If got <= 0 Or Stopping Then Exit Do
            buf.AddRange(chunk.Take(got))
            Do
                Dim frame() As Byte = Nothing, s As Integer
                For s = 0 To buf.Count - 2
                    Dim n As Integer = FrameLength(buf, s)
                    If n > 0 AndAlso s + n <= buf.Count Then
                        frame = buf.GetRange(s, n).ToArray()
                        If CrcOk(frame) Then Exit For
                        frame = Nothing
                    End If
                Next
                If frame Is Nothing Then Exit Do
                buf.RemoveRange(0, s + frame.Length)
                Dim rep() As Byte = Answer(frame)
                If rep IsNot Nothing Then
                    output.Write(rep, 0, rep.Length)
                    output.Flush()
                End If
            Loop
            If buf.Count > 1024 Then buf.Clear()
        Loop
    End Sub

    ''' <summary>
    ''' Opens a port or pty for Serve or Start without a buffer: Mono's buffered FileStream sends
    ''' back the bytes it has read ahead with the next write.
    ''' </summary>
    Public Shared Function OpenPort(ByVal path As String) As FileStream
        Return New FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
    End Function

    ''' <summary>Serves port (e.g. OpenPort on the far end of a pty pair) on a background thread.</summary>
    Public Sub Start(ByVal port As Stream)
        Served = port
        Stopping = False
        Worker = New Thread(Sub() Serve(port, port)) With {.IsBackground = True}
        Worker.Start()
    End Sub

    ''' <summary>
    ''' Closes Start's stream. A thread blocked in a read ends when that read returns (at the
    ''' latest when the pty goes away) and answers nothing more.
    ''' </summary>
    Public Sub [Stop]()
        Stopping = True
        If Served IsNot Nothing Then Served.Close()
        If Worker IsNot Nothing Then Worker.Join(200)
    End Sub
End Class
