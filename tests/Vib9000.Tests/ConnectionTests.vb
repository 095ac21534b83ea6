' Jobs 9, 10, 18, 20 and 32: finding the logger on a serial port, the remote (TCP) connection and
' its setting, the options, and Test > TCP; with the error paths they rest on.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Vib9000

<NonParallelizable>
Public Class ConnectionTests
    Private Shared ReadOnly M As vib9000Parent = TestSupport.Main

    <TearDown>
    Public Sub CloseLink()
        If Util1.CommPortNumber = "TCP" Then TCPUtil.TCPClose()
        Util1.CommPortNumber = ""
        StandIn.Stop()
    End Sub

    <Test>
    Public Sub SetRemoteConnectionKeepsAddressAndPort()
        M.ToolStripMenuItem3.PerformClick()
        TestSupport.Pump(200)
        Dim f = Vib9000.My.MyProject.Forms.RemConSet
        f.TextBox1.Text = " 127.0.0.1 "
        f.NumericUpDown1.Value = 4321
        TestSupport.Pump(200)
        f.Button1.PerformClick()
        TestSupport.Pump(200)
        Vib9000.My.MySettings.Default.Reload()
        Assert.That(Vib9000.My.MySettings.Default.TCPipaddress, [Is].EqualTo("127.0.0.1"))
        Assert.That(Vib9000.My.MySettings.Default.TCPPort, [Is].EqualTo(4321))
        M.LoggerRemotrConnect.PerformClick()
        TestSupport.Pump(200)
        Assert.That(Vib9000.My.MyProject.Forms.RemConSel.Label2.Text, Does.Contain("127.0.0.1").And.Contain("4321"))
        Vib9000.My.MyProject.Forms.RemConSel.Button2.PerformClick()
        TestSupport.Pump(200)
    End Sub

    <Test>
    Public Sub RemoteConnectAndClose()
        Dim port = StandIn.Start()
        Vib9000.My.MySettings.Default.TCPipaddress = "127.0.0.1"
        Vib9000.My.MySettings.Default.TCPPort = port
        M.LoggerRemotrConnect.PerformClick()
        TestSupport.Pump(200)
        Vib9000.My.MyProject.Forms.RemConSel.Button1.PerformClick()
        TestSupport.Pump(200)
        Assert.That(Util1.CommPortNumber, [Is].EqualTo("TCP"))
        Assert.That(M.ToolStripStatusLabel1.Text, Does.StartWith("Connected: TCP (127.0.0.1) Alrivia"))
        Dim w = Vib9000.My.MyProject.Forms.LogTCPConnect
        Assert.That(w.Button1.Visible And w.Label3.Visible)
        Assert.That(w.ProgressBar1.Value, [Is].EqualTo(4))
        ' The link works: the status command goes through it.
        logstatus(0)
        Assert.That(Util1.StatData(0) + 256 * Util1.StatData(1), [Is].EqualTo(2051))
        w.Button1.PerformClick()
        TestSupport.Pump(200)
        Assert.That(Util1.CommPortNumber, [Is].EqualTo(""))
        Assert.That(M.ToolStripStatusLabel1.Text, [Is].EqualTo(""))
        Assert.That(TCPUtil.client.Connected, [Is].False)
    End Sub

    <Test>
    Public Sub RemoteConnectWithoutLogger()
        ' No setting: the stored address is refused before any connection.
        TestSupport.Messages.Clear()
        Vib9000.My.MySettings.Default.TCPipaddress = ""
        M.LoggerRemotrConnect.PerformClick()
        TestSupport.Pump(200)
        Vib9000.My.MyProject.Forms.RemConSel.Button1.PerformClick()
        TestSupport.Pump(300)
        Assert.That(TestSupport.Messages, Has.Some.Contains("Connection Settings not valid"))
        ' An address where no logger listens.
        Vib9000.My.MySettings.Default.TCPipaddress = "127.0.0.1"
        Vib9000.My.MySettings.Default.TCPPort = FreePort()
        M.LoggerRemotrConnect.PerformClick()
        TestSupport.Pump(200)
        Vib9000.My.MyProject.Forms.RemConSel.Button1.PerformClick()
        TestSupport.Pump(300)
        Assert.That(TestSupport.Messages, Has.Some.Contains("Socket Error"))
        Assert.That(Util1.CommPortNumber, [Is].Not.EqualTo("TCP"))
        Assert.That(M.ToolStripStatusLabel1.Text, [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub OptionsAreKept()
        Dim before = {Util1.DataVaultPath, Util1.VibFilePath, CStr(Util1.TCPMaxBlockSize)}
        Try
            M.OptionsToolStripMenuItem.PerformClick()
            TestSupport.Pump(200)
            Dim f = Vib9000.My.MyProject.Forms.Configure
            Assert.That(f.TextBox2.Text, [Is].EqualTo(Util1.VibFilePath))
            f.TextBox1.Text = TestSupport.WorkDir & "/"
            f.TextBox2.Text = TestSupport.WorkDir
            f.NumericUpDown1.Value = 3
            TestSupport.Pump(200)
            f.Button1.PerformClick()
            TestSupport.Pump(200)
            Assert.That(Util1.TCPMaxBlockSize, [Is].EqualTo(3))
            Assert.That(Util1.VibFilePath, [Is].EqualTo(TestSupport.WorkDir))
            Vib9000.My.MySettings.Default.Reload()
            Assert.That(Vib9000.My.MySettings.Default.DataVaultPath, [Is].EqualTo(TestSupport.WorkDir & "/"))
            Assert.That(Vib9000.My.MySettings.Default.VibFilePath, [Is].EqualTo(TestSupport.WorkDir))
            Assert.That(Vib9000.My.MySettings.Default.TCPMaxBlock, [Is].EqualTo(3))
        Finally
            Util1.DataVaultPath = before(0) : Util1.VibFilePath = before(1) : Util1.TCPMaxBlockSize = CInt(before(2))
            Vib9000.My.MySettings.Default.DataVaultPath = before(0) : Vib9000.My.MySettings.Default.VibFilePath = before(1)
            Vib9000.My.MySettings.Default.TCPMaxBlock = CInt(before(2))
            Vib9000.My.MySettings.Default.Save()
        End Try
    End Sub

    <Test>
    Public Sub TestTcpUsesRemoteSetting()
        Dim port = StandIn.Start()
        Vib9000.My.MySettings.Default.TCPipaddress = "127.0.0.1"
        Vib9000.My.MySettings.Default.TCPPort = port
        ' Mono leaves a stray window when a shown form becomes an MDI child in Load: the test makes
        ' the form a child before the menu shows it.
        Vib9000.My.MyProject.Forms.TCPTest.MdiParent = M
        M.TCPToolStripMenuItem1.PerformClick()
        TestSupport.Pump(200)
        Dim f = Vib9000.My.MyProject.Forms.TCPTest
        f.Button1.PerformClick()
        TestSupport.Pump(200)
        Assert.That(Util1.CommPortNumber, [Is].EqualTo("TCP"))
        Assert.That(M.ToolStripStatusLabel1.Text, Does.StartWith("Connected: TCP (127.0.0.1)"))
        f.Button2.PerformClick()
        TestSupport.Pump(500)
        ' The status reply (59 bytes) waits unread on the link.
        Assert.That(TCPUtil.client.Available, [Is].EqualTo(59))
        f.Button3.PerformClick()
        TestSupport.Pump(200)
        Assert.That(Util1.CommPortNumber, [Is].EqualTo(""))
        f.Close()
    End Sub

    ''' <summary>
    ''' Job 9 through a pty bridge (../shared/serial/pty-logger, socat): first no logger behind the
    ''' only bridge, then the stand-in. Mono opens a pty as a serial port only with the bridge's shim
    ''' preloaded, so without it the test runs itself again in a process that has it.
    ''' </summary>
    <Test>
    Public Sub SerialConnect()
        Dim emptyPort = FreePort()
        Dim empty = Bridge(emptyPort)
        Try
            If InStr(Environment.GetEnvironmentVariable("LD_PRELOAD"), "ttyshim") = 0 Then
                Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" --where ""test == Vib9000.Tests.ConnectionTests.SerialConnect"" --noresult --work=""{2}""",
                    Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".nuget/packages/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"),
                    GetType(ConnectionTests).Assembly.Location, TestSupport.WorkDir))
                psi.UseShellExecute = False
                psi.RedirectStandardOutput = True
                psi.EnvironmentVariables("LD_PRELOAD") = empty.Item2
                Dim p = Process.Start(psi)
                Dim output = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Assert.That(p.ExitCode, [Is].EqualTo(0), output)
                Return
            End If
            TestSupport.Messages.Clear()
            M.LoggerConnect.PerformClick()
            Assert.That(Util1.CommPortNumber, [Is].EqualTo(""))
            Assert.That(TestSupport.Messages, Has.Some.Contains("No logger found"))
            Dim port = StandIn.Start()
            Dim dev = Bridge(port)
            Try
                TestSupport.Pump(1500)
                M.LoggerConnect.PerformClick()
                Assert.That(Util1.CommPortNumber, Does.StartWith("/dev/ttyUSB"))
                Assert.That(M.ToolStripStatusLabel1.Text, Does.StartWith("Connected: USB (/dev/ttyUSB").And.Contain("S/N 2051"))
                Vib9000.My.MyProject.Forms.logconnect.Button1.PerformClick()
            Finally
                StopBridge(dev, port)
            End Try
        Finally
            StopBridge(empty, emptyPort)
        End Try
    End Sub

    Private Shared Sub StopBridge(ByVal b As Tuple(Of Integer, String), ByVal port As Integer)
        Process.GetProcessById(b.Item1).Kill()
        File.Delete("/dev/ttyUSB" & port)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>/dev/ttyUSB&lt;port&gt; bridged to 127.0.0.1:port; gives socat's pid and the shim.</summary>
    Private Shared Function Bridge(ByVal port As Integer) As Tuple(Of Integer, String)
        Dim d = New DirectoryInfo(Path.GetDirectoryName(GetType(ConnectionTests).Assembly.Location))
        Do Until File.Exists(Path.Combine(d.FullName, "shared", "serial", "pty-logger"))
            d = d.Parent
        Loop
        Dim psi As New ProcessStartInfo(Path.Combine(d.FullName, "shared", "serial", "pty-logger"), port & " /dev/ttyUSB" & port)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Dim p = Process.Start(psi)
        Dim parts = p.StandardOutput.ReadLine().Split(" "c)
        p.WaitForExit()
        Return Tuple.Create(CInt(parts(0)), parts(1))
    End Function
End Class
