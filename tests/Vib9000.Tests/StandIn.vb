' Starts and stops the stand-in logger (stubs/Vib9000Logger) for the tests, and connects the
' program to it over TCP through the program's own TCPConnect.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class StandIn
    Private Shared Proc As Process
    Public Shared Port As Integer

    ''' <summary>Starts the stand-in under mono on a free port with fresh state (stopping a previous
    ''' one) and returns the port. args: extra arguments, e.g. "noevents", "nomodem".</summary>
    Public Shared Function Start(Optional ByVal args As String = "") As Integer
        [Stop]()
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim psi As New ProcessStartInfo("mono", """" & Exe() & """ " & Port & " " & args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Proc = Process.Start(psi)
        ' The stand-in prints one line once it listens.
        Dim line As String = Proc.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.Contains("listening") Then Throw New InvalidOperationException("stand-in logger did not start")
        Return Port
    End Function

    Public Shared Sub [Stop]()
        If Proc Is Nothing Then Exit Sub
        Try
            If Not Proc.HasExited Then Proc.Kill()
            Proc.WaitForExit(5000)
        Catch ex As InvalidOperationException
        End Try
        Proc = Nothing
    End Sub

    ''' <summary>Connects the program to the running stand-in (or to the relay on relayPort):
    ''' CommPortNumber = "TCP".</summary>
    Public Shared Sub ConnectTcp(Optional ByVal relayPort As Integer = 0)
        Vib9000.Util1.TCPipaddress = "127.0.0.1"
        Vib9000.Util1.TCPPort = If(relayPort = 0, Port, relayPort)
        Vib9000.TCPUtil.TCPConnect("127.0.0.1", Vib9000.Util1.TCPPort, "i")
        TestSupport.Pump(100)
    End Sub

    ''' <summary>Connects the program, as ConnectTcp does, to a relay that passes bytes between it
    ''' and the stand-in until the first F4 request for an event's blocks (the stand-in keeps its
    ''' events from 3 * 65536 up, above the index rows and the system log): that request is not
    ''' passed on, the returned handle is set, the program's address is cleared and both sides
    ''' are closed. With the address cleared, TCPComms ends its wait for the reply at once, where
    ''' a timeout would reconnect and open message boxes on the collect thread.</summary>
    Public Shared Function ConnectRelay() As WaitHandle
        Dim broken As New ManualResetEvent(False)
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim relay As New Thread(
            Sub()
                Dim program As TcpClient = l.AcceptTcpClient()
                l.Stop() ' a reconnect to the relay is refused
                Dim logger As New TcpClient("127.0.0.1", Port)
                Dim answers As New Thread(
                    Sub()
                        Try
                            logger.GetStream().CopyTo(program.GetStream())
                        Catch ex As Exception ' closed by the break
                        End Try
                    End Sub)
                answers.IsBackground = True
                answers.Start()
                Dim chunk(4095) As Byte
                Dim request As New List(Of Byte)
                Try
                    Do
                        Dim n As Integer = program.GetStream().Read(chunk, 0, chunk.Length)
                        If n <= 0 Then Exit Do
                        request.AddRange(chunk.Take(n))
                        If request(0) = AscW("F"c) Then
                            If request.Count < 6 Then Continue Do
                            If request(1) = AscW("4"c) AndAlso ((CLng(request(2)) * 256 + request(3)) * 256 + request(4)) * 256 + request(5) >= 3 * 65536 Then Exit Do
                        End If
                        logger.GetStream().Write(request.ToArray(), 0, request.Count)
                        request.Clear()
                    Loop
                Catch ex As IOException
                End Try
                broken.Set()
                Vib9000.Util1.TCPipaddress = ""
                program.Close()
                logger.Close()
            End Sub)
        relay.IsBackground = True
        relay.Start()
        ConnectTcp(CType(l.LocalEndpoint, IPEndPoint).Port)
        Return broken
    End Function

    ''' <summary>Makes device a serial port of the stand-in listening on port, through
    ''' ../shared/serial/pty-logger (socat); Mono opens it with the shim the test command
    ''' preloads. Returns socat's process.</summary>
    Public Shared Function SerialBridge(ByVal tcpPort As Integer, ByVal device As String) As Process
        Dim d As String = Path.GetDirectoryName(GetType(StandIn).Assembly.Location)
        Do Until File.Exists(Path.Combine(d, "shared", "serial", "pty-logger"))
            d = Path.GetDirectoryName(d)
        Loop
        Dim psi As New ProcessStartInfo("bash", Path.Combine(d, "shared", "serial", "pty-logger") & " " & tcpPort & " " & device)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Dim p As Process = Process.Start(psi)
        Return Process.GetProcessById(CInt(p.StandardOutput.ReadToEnd().Split(" "c)(0)))
    End Function

    Public Shared Sub StopBridge(ByVal socat As Process, ByVal device As String)
        socat.Kill()
        socat.WaitForExit(5000)
        File.Delete(device)
    End Sub

    Private Shared Function Exe() As String
        Dim d As String = Path.GetDirectoryName(GetType(StandIn).Assembly.Location)
        Do While d IsNot Nothing
            Dim f As String = Path.Combine(d, "stubs", "Vib9000Logger", "bin", "Debug", "net48", "Vib9000Logger.exe")
            If File.Exists(f) Then Return f
            d = Path.GetDirectoryName(d)
        Loop
        Throw New FileNotFoundException("Vib9000Logger.exe not built")
    End Function

    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() [Stop]()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() [Stop]()
    End Sub
End Class
