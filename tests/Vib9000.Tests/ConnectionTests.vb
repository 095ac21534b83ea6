' Finding the logger on a serial port, the remote (TCP) connection and
' its setting, the options, and Test > TCP; with the error paths they rest on.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Vib9000

<NonParallelizable>
Public Class ConnectionTests
    ''' <summary>
    ''' All tests drive the one main window that TestSupport.Main holds, clicking its menu items as
    ''' a user would.
    ''' </summary>
    Private Shared ReadOnly M As vib9000Parent = TestSupport.Main

    <TearDown>
    Public Sub CloseLink()
        ' TCPClose is called only when the last test left a TCP link open; the port name is then
        ' cleared so the next test starts unconnected.
        If Util1.CommPortNumber = "TCP" Then TCPUtil.TCPClose()
        Util1.CommPortNumber = ""
        StandIn.Stop()
    End Sub

    <Test>
    Public Sub SetRemoteConnectionKeepsAddressAndPort()
        M.ToolStripMenuItem3.PerformClick()
        TestSupport.Pump(200)
        Dim f = Vib9000.My.MyProject.Forms.RemConSet
        ' The address is typed with spaces around it; the assertion below expects the stored value
        ' trimmed.
        f.TextBox1.Text = " 127.0.0.1 "
        f.NumericUpDown1.Value = 4321
        TestSupport.Pump(200)
        f.Button1.PerformClick()
        TestSupport.Pump(200)
        ' Reload re-reads the stored settings, so the assertions check what the form saved rather
        ' than values held only in memory.
        Vib9000.My.MySettings.Default.Reload()
        Assert.That(Vib9000.My.MySettings.Default.TCPipaddress, [Is].EqualTo("127.0.0.1"))
        Assert.That(Vib9000.My.MySettings.Default.TCPPort, [Is].EqualTo(4321))
        M.LoggerRemotrConnect.PerformClick()
        TestSupport.Pump(200)
        ' The selection dialog's Label2 shows the saved address and port, which proves the dialog
        ' reads the setting just stored.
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
        ' The serial number is the first two status bytes, low byte first: 2051 = 3 + 256 × 8.
        Assert.That(Util1.StatData(0) + 256 * Util1.StatData(1), [Is].EqualTo(2051))
        ' The connect window's Button1 ends the link; the port name, the status label and the
        ' socket must all show it closed.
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
        ' With an empty address the dialog must refuse before trying any socket.
        Vib9000.My.MySettings.Default.TCPipaddress = ""
        M.LoggerRemotrConnect.PerformClick()
        TestSupport.Pump(200)
        Vib9000.My.MyProject.Forms.RemConSel.Button1.PerformClick()
        TestSupport.Pump(300)
        Assert.That(TestSupport.Messages, Has.Some.Contains("Connection Settings not valid"))
        ' An address where no logger listens.
        Vib9000.My.MySettings.Default.TCPipaddress = "127.0.0.1"
        ' FreePort returns a loopback port with nothing listening, so the connect attempt is
        ' refused and must surface as a socket error.
        Vib9000.My.MySettings.Default.TCPPort = FreePort()
        M.LoggerRemotrConnect.PerformClick()
        TestSupport.Pump(200)
        Vib9000.My.MyProject.Forms.RemConSel.Button1.PerformClick()
        TestSupport.Pump(300)
        Assert.That(TestSupport.Messages, Has.Some.Contains("Socket Error"))
        ' A failed connect must leave the port name unset and the status label blank.
        Assert.That(Util1.CommPortNumber, [Is].Not.EqualTo("TCP"))
        Assert.That(M.ToolStripStatusLabel1.Text, [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub OptionsAreKept()
        ' The three values are kept as strings, and TCPMaxBlockSize goes back through CInt, so
        ' Finally can restore both Util1 and the stored settings.
        Dim before = {Util1.DataVaultPath, Util1.VibFilePath, CStr(Util1.TCPMaxBlockSize)}
        Try
            M.OptionsToolStripMenuItem.PerformClick()
            TestSupport.Pump(200)
            Dim f = Vib9000.My.MyProject.Forms.Configure
            Assert.That(f.TextBox2.Text, [Is].EqualTo(Util1.VibFilePath))
            ' DataVaultPath gets a trailing "/" and VibFilePath none; the assertions expect each
            ' saved exactly as typed.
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
            ' Saving the restored values keeps this test's paths and block size out of every later
            ' test and run.
            Vib9000.My.MySettings.Default.Save()
        End Try
    End Sub

    <Test>
    Public Sub TestTcpUsesRemoteSetting()
        Dim port = StandIn.Start()
        Vib9000.My.MySettings.Default.TCPipaddress = "127.0.0.1"
        Vib9000.My.MySettings.Default.TCPPort = port
        ' As at the program's start: no link was ever opened, and Close does nothing.
        TCPUtil.client = Nothing
        M.TCPToolStripMenuItem1.PerformClick()
        TestSupport.Pump(200)
        Dim f = Vib9000.My.MyProject.Forms.TCPTest
        f.Button3.PerformClick()
        ' Button1 connects with the stored remote address and port, not with values typed into the
        ' test window.
        f.Button1.PerformClick()
        TestSupport.Pump(200)
        Assert.That(Util1.CommPortNumber, [Is].EqualTo("TCP"))
        Assert.That(M.ToolStripStatusLabel1.Text, Does.StartWith("Connected: TCP (127.0.0.1)"))
        f.Button2.PerformClick()
        ' The pump is longer here, so the whole reply has arrived before Available is read.
        TestSupport.Pump(500)
        ' The status reply (59 bytes) waits unread on the link.
        Assert.That(TCPUtil.client.Available, [Is].EqualTo(59))
        f.Button3.PerformClick()
        TestSupport.Pump(200)
        Assert.That(Util1.CommPortNumber, [Is].EqualTo(""))
        ' TearDown only closes the link, so the test window is closed here.
        f.Close()
    End Sub

    ''' <summary>Logger > Connect through a pty bridge: first no logger behind the only bridge, then the
    ''' stand-in.</summary>
    <Test>
    Public Sub SerialConnect()
        ' This bridge leads to a port where nothing listens, so the device exists but never
        ' answers the search.
        Dim empty = StandIn.SerialBridge(FreePort(), "/dev/ttyUSB8")
        Try
            TestSupport.Messages.Clear()
            M.LoggerConnect.PerformClick()
            Assert.That(Util1.CommPortNumber, [Is].EqualTo(""))
            Assert.That(TestSupport.Messages, Has.Some.Contains("No logger found"))
            Dim dev = StandIn.SerialBridge(StandIn.Start(), "/dev/ttyUSB9")
            Try
                TestSupport.Pump(1500)
                M.LoggerConnect.PerformClick()
                Assert.That(Util1.CommPortNumber, Does.StartWith("/dev/ttyUSB"))
                Assert.That(M.ToolStripStatusLabel1.Text, Does.StartWith("Connected: USB (/dev/ttyUSB").And.Contain("S/N 2051"))
                Vib9000.My.MyProject.Forms.logconnect.Button1.PerformClick()
                ' Unplugged (the device is gone): one message, and the next command searches again.
                File.Delete("/dev/ttyUSB9")
                TestSupport.Messages.Clear()
                ' Flash Read is reachable only from the engineering menus, so they are shown for
                ' this command and hidden again in Finally.
                FactoryToolTests.EngineeringMenus(True)
                Try
                    M.FlashReadToolStripMenuItem.PerformClick()
                    Vib9000.My.MyProject.Forms.FlashRead.Button1.PerformClick()
                    TestSupport.Pump(300)
                    ' Exactly one message, not one for each failed read.
                    Assert.That(TestSupport.Messages, Has.Exactly(1).EqualTo("Logger disconnected"))
                    Assert.That(Util1.CommPortNumber, [Is].EqualTo(""))
                Finally
                    FactoryToolTests.EngineeringMenus(False)
                End Try
            Finally
                ' The nested Finally blocks stop the bridges in reverse order and remove their
                ' device paths, even when an assertion fails.
                StandIn.StopBridge(dev, "/dev/ttyUSB9")
            End Try
        Finally
            StandIn.StopBridge(empty, "/dev/ttyUSB8")
        End Try
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the system pick an unused loopback port; the listener is stopped at
    ''' once, so nothing answers on that port afterwards.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function
End Class
