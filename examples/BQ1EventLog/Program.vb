Imports NorleNix
Imports BQ1

''' <summary>
''' Reads a BQ1 controller's detailed event log over the serial port named on the command line and
''' prints it newest first, then the 60 samples of the newest event. "clear" as the second
''' argument empties the log instead.
''' </summary>
Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.WriteLine("usage: BQ1EventLog <port> [clear]")
            Return 2
        End If
        ' ProgressBarShow needs a window and a bar; the texts come in English.
        Common.Frm_MDI = New Form
        Common.ProgressBar = New ToolStripProgressBar
        Common.Language = Common._Language.英文
        Common.COM = New IO.Ports.SerialPort(args(0), Common._BaudRate)
        Try
            Common.COM.Open()
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return 1
        End Try
        ' Com_Err starts True and blocks every exchange until the port is open.
        Common.Com_Err = False
        Try
            If args.Length > 1 AndAlso args(1) = "clear" Then
                Dim ok As Boolean = ClearMoreEvent()
                Console.WriteLine("ClearMoreEvent: " & ok)
                Return If(ok, 0, 1)
            End If

            If Not ReadMoreEventlog_Big() Then
                Console.WriteLine("ReadMoreEventlog_Big: False")
                Return 1
            End If
            Console.WriteLine(MoreEventRecord_Big.Length & " events")
            For Each ev In MoreEventRecord_Big
                Console.WriteLine(ev.EventType & vbTab & ev.EventDate & vbTab & ev.EventTime)
            Next
            If MoreEventRecord_Big.Length = 0 Then Return 0

            If Not ReadMoreEventlog_Small(MoreEventRecord_Big(0).MoreEvent_SmallAddr) Then
                Console.WriteLine("ReadMoreEventlog_Small: False")
                Return 1
            End If
            Console.WriteLine("#" & vbTab & String.Join(vbTab, Display_Item_C) & vbTab & "S1" & vbTab & "S2")
            For i As Integer = 0 To MoreEventRecord_Small.Length - 1
                With MoreEventRecord_Small(i)
                    Console.WriteLine(String.Join(vbTab, i + 1, .VA1, .VB1, .VC1, .VA2, .VB2, .VC2, .IA, .IB, .IC, .频率1, .频率2, .功率因数, .功率, .S1电压情况, .S2电压情况))
                End With
            Next
            Return 0
        Finally
            Common.COM.Close()
        End Try
    End Function
End Module
