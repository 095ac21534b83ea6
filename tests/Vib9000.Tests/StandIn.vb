' Starts and stops the stand-in logger (stubs/Vib9000Logger) for the tests, and connects the
' program to it over TCP through the program's own TCPConnect.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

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

    ''' <summary>Connects the program to the running stand-in: CommPortNumber = "TCP".</summary>
    Public Shared Sub ConnectTcp()
        Vib9000.Util1.TCPipaddress = "127.0.0.1"
        Vib9000.Util1.TCPPort = Port
        Vib9000.TCPUtil.TCPConnect("127.0.0.1", Port, "i")
        TestSupport.Pump(100)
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
