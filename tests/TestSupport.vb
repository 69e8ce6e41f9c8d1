Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Helpers for tests that reach a modal dialog: a WinForms timer keeps ticking while the dialog
''' pumps messages, finds the open form that matches and acts on it.
''' </summary>
Module TestSupport
    Public Function WhenOpen(ByVal match As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso match(f) Then
                                       t.Stop()
                                       act(f)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>
    ''' Clicks the named button of the form.
    ''' </summary>
    Public Sub Click(ByVal f As Form, ByVal name As String)
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub
End Module

''' <summary>
''' A simulated controller behind a pseudo-terminal pair: the program opens PortName, the
''' controller serves the far end. Sim holds its state for the test to read.
''' </summary>
Public Class SimPort
    Implements IDisposable
    Public ReadOnly Sim As Stubs.Controller
    Public ReadOnly PortName As String
    Public ReadOnly Line As LineFault
    Private ReadOnly Socat As Process

    Public Sub New(ByVal seed As String)
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "ats-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        PortName = IO.Path.Combine(dir, "A")
        Dim farEnd As String = IO.Path.Combine(dir, "B")
        Socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & PortName & " pty,raw,echo=0,link=" & farEnd) With {.UseShellExecute = False})
        Dim waited As Integer = 0
        Do Until (IO.File.Exists(PortName) And IO.File.Exists(farEnd)) Or waited > 5000
            Threading.Thread.Sleep(50) : waited += 50
        Loop
        Sim = New Stubs.Controller(SeedPath(seed))
        Line = New LineFault(Stubs.Controller.OpenPort(farEnd))
        Sim.Start(Line)
    End Sub

    Public Shared Function SeedPath(ByVal name As String) As String
        Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(SimPort).Assembly.Location), "seeds", name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Sim.Stop()
        If Not Socat.HasExited Then Socat.Kill()
        Socat.WaitForExit()
    End Sub
End Class

''' <summary>
''' The controller's end of the line. Replies pass unchanged, except those that SpoilNext names:
''' they arrive with their last byte changed, as a noisy line gives them, so their CRC fails.
''' </summary>
Public Class LineFault
    Inherits IO.Stream
    Private ReadOnly Port As IO.Stream
    Private ReadOnly Spoiled As New HashSet(Of Integer)
    Private Sent As Integer

    Public Sub New(ByVal port As IO.Stream)
        Me.Port = port
    End Sub

    ''' <summary>
    ''' Spoils the replies with these numbers, counted from 0 at the next reply.
    ''' </summary>
    Public Sub SpoilNext(ByVal ParamArray replies() As Integer)
        Spoiled.Clear()
        Spoiled.UnionWith(replies)
        Sent = 0
    End Sub

    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Dim b() As Byte = buffer.Skip(offset).Take(count).ToArray()
        If Spoiled.Contains(Sent) Then b(count - 1) = b(count - 1) Xor &HFF
        Sent += 1
        Port.Write(b, 0, count)
    End Sub

    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Return Port.Read(buffer, offset, count)
    End Function

    Public Overrides Sub Flush()
        Port.Flush()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Port.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Public Overrides ReadOnly Property CanRead As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Length As Long
        Get
            Throw New NotSupportedException
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Throw New NotSupportedException
        End Get
        Set(ByVal value As Long)
            Throw New NotSupportedException
        End Set
    End Property

    Public Overrides Function Seek(ByVal offset As Long, ByVal origin As IO.SeekOrigin) As Long
        Throw New NotSupportedException
    End Function

    Public Overrides Sub SetLength(ByVal value As Long)
        Throw New NotSupportedException
    End Sub
End Class

''' <summary>
''' The program's main window, shown once as My.Application shows it, with its timer stopped so
''' that a test runs the ticks of HAT560_Main itself.
''' </summary>
Module HatApp
    Public Function Main() As HAT500.FrmMain
        ' The window opens the kept port as it loads: "USB" opens without a box, whatever an
        ' earlier run kept.
        If HAT500.My.MyProject.Forms.m_FrmMain Is Nothing Then HAT500.My.MySettings.Default.COM = "USB"
        Dim f As HAT500.FrmMain = HAT500.My.MyProject.Forms.FrmMain
        If Not f.Visible Then f.Show()
        f.TmrMain.Enabled = False
        Return f
    End Function

    ''' <summary>
    ''' Runs n ticks of the state machine, as TmrMain does.
    ''' </summary>
    Public Sub Ticks(ByVal n As Integer)
        For i As Integer = 1 To n
            HAT500.MainF.HAT560_Main()
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Chooses a port on the main window's tool strip, as a user picks it from the list.
    ''' </summary>
    Public Sub ChoosePort(ByVal name As String)
        Dim box As ToolStripComboBox = Main().ToolStripComboBox2
        If Not box.Items.Contains(name) Then box.Items.Add(name)
        box.SelectedItem = name
    End Sub

    ''' <summary>
    ''' Chooses the model on the tool strip.
    ''' </summary>
    Public Sub ChooseModel(ByVal name As String)
        Main().ToolStripComboBox1.SelectedItem = name
    End Sub
End Module
