' About's three clicks show the engineering menus; each tool, started from its
' menu, changes the stand-in logger's state as the next status read (Logger > Status) shows.
Imports System.Reflection
Imports Vib9000.Util1

Public Class AboutTests

    Public Shared Sub ClickVersion(ByVal times As Integer)
        Dim onClick As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance)
        For i = 1 To times
            onClick.Invoke(Vib9000.My.MyProject.Forms.AboutBox1.LabelVersion, {EventArgs.Empty})
        Next
    End Sub

    <Test>
    Public Sub AboutThreeClicksShowEngineeringMenus()
        Dim m = TestSupport.Main
        m.AboutToolStripMenuItem1.PerformClick()
        TestSupport.Pump(100)
        Dim about = Vib9000.My.MyProject.Forms.AboutBox1
        Assert.That(about.Visible And about.MdiParent Is m)
        Assert.That(about.LabelVersion.Text, Does.StartWith("Version 1.0"))
        ClickVersion(2)
        Assert.That(m.CalibrationDateToolStripMenuItem.Available, [Is].False)
        ClickVersion(1)
        Assert.That(testmode, [Is].EqualTo(1))
        For Each item As ToolStripItem In {m.CalibrationDateToolStripMenuItem, m.BatteryCalibrate, m.LoggerIdentityToolStripMenuItem1,
                m.LoggerTypeToolStripMenuItem1, m.SerialNumberToolStripMenuItem1, m.MPUIdentity, m.TestToolStripMenuItem, m.VaultToolStripMenuItem}
            Assert.That(item.Available, item.Text)
        Next
        ClickVersion(1)
        Assert.That(testmode, [Is].EqualTo(0))
        Assert.That(m.MPUIdentity.Available, [Is].False)
        about.OKButton.PerformClick()
        TestSupport.Pump(100)
        Assert.That(about.Visible, [Is].False)
    End Sub
End Class

Public Class FactoryToolTests
    Private Shared ReadOnly Property F As Vib9000.My.MyProject.MyForms
        Get
            Return Vib9000.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>About's three clicks (shown = True) or one more click (hidden).</summary>
    Public Shared Sub EngineeringMenus(ByVal shown As Boolean)
        TestSupport.Main.AboutToolStripMenuItem1.PerformClick()
        AboutTests.ClickVersion(If(shown, 3, 1))
        F.AboutBox1.Close()
    End Sub

    <OneTimeSetUp>
    Public Sub ShowMenusAndConnect()
        EngineeringMenus(True)
        StandIn.Start()
        StandIn.ConnectTcp()
    End Sub

    ' The tools stay open (MDI children): under Mono a child closed here gets a paint after its
    ' disposal, whose exception stops later message boxes from being seen.
    <OneTimeTearDown>
    Public Sub HideMenusAndStop()
        EngineeringMenus(False)
        StandIn.Stop()
    End Sub


    Public Shared Function LastMessage() As String
        TestSupport.Pump(300)
        Return TestSupport.Messages.Last()
    End Function

    Public Shared Sub ReadStatus()
        logstatus(0)
        Assert.That(StatData.Length, [Is].GreaterThan(47))
    End Sub

    ''' <summary>LogBatCalib, logger battery only: a logger with a modem answers
    ''' 15 bytes (logger and modem sections; the 11-byte layout is in ProgrammeTests).</summary>
    <Test>
    Public Sub BatteryCalibrateLoggerAndModemReply()
        Assert.That(BatteryCalibrate(), Does.StartWith("Logger Battery Reading: 187 2" & vbCr & "Logger Battery Calibration Set" & vbCr & "Offset: previous 128 new 170"))
        Assert.That(LastMessage(), Does.Contain("Modem Battery Reading: 193 2").And.Not.Contain("Modem Battery Calibration Set"))
    End Sub

    ''' <summary>Battery Calibrate's logger-battery button with the logger's serial number: the
    ''' message shown; the status then holds the new offset.</summary>
    Public Shared Function BatteryCalibrate() As String
        TestSupport.Main.BatteryCalibrate.PerformClick()
        Dim form = Vib9000.My.MyProject.Forms.LogBatCalib
        ReadStatus()
        form.NumericUpDown3.Value = StatData(0) + 256 * StatData(1)
        form.Button3.PerformClick()
        BatteryCalibrate = LastMessage()
        ReadStatus()
        Assert.That(StatData(22), [Is].EqualTo(170))
    End Function

    <Test>
    Public Sub CalibrationDateIsSet()
        TestSupport.Main.CalibrationDateToolStripMenuItem.PerformClick()
        Dim form = F.logcalibrate
        form.NumericUpDown1.Value = 7
        form.NumericUpDown2.Value = 2031
        form.Button1.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Calibration date set"))
        Assert.That(form.Label1.Text, [Is].EqualTo("Calibration due: 7/2031"))
        ReadStatus()
        Assert.That({StatData(16), StatData(17)}, [Is].EqualTo({7, 31}))
    End Sub

    <Test>
    Public Sub IdentityIsSet()
        TestSupport.Main.LoggerIdentityToolStripMenuItem1.PerformClick()
        Dim form = F.LogIdent
        form.TextBox1.Text = "North quarry"
        form.Button1.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Identity set"))
        ReadStatus()
        Assert.That(System.Text.Encoding.ASCII.GetString(StatData, 32, 16), [Is].EqualTo("North quarry    "))
    End Sub

    <Test>
    Public Sub LoggerTypeIsSet()
        TestSupport.Main.LoggerTypeToolStripMenuItem1.PerformClick()
        Dim form = F.LogType
        form.NumericUpDown1.Value = 5
        form.Button1.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Logger type set"))
        Assert.That(form.Label1.Text, [Is].EqualTo("Logger type: 5"))
        ReadStatus()
        Assert.That(StatData(14), [Is].EqualTo(5))
    End Sub

    <Test>
    Public Sub SerialNumberIsSet()
        TestSupport.Main.SerialNumberToolStripMenuItem1.PerformClick()
        Dim form = F.logSerial
        form.NumericUpDown1.Value = 4321
        form.Button1.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Serial number set"))
        Assert.That(form.Label1.Text, [Is].EqualTo("Serial number: 4321"))
        ReadStatus()
        Assert.That(StatData(0) + 256 * StatData(1), [Is].EqualTo(4321))
    End Sub

    <Test>
    Public Sub BoardSerialNumberIsSet()
        TestSupport.Main.MPUIdentity.PerformClick()
        Dim form = F.LogBSN
        form.NumericUpDown1.Value = 777
        form.Button1.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Board serial number set"))
        Assert.That(form.Label1.Text, [Is].EqualTo("Board serial number: 777"))
        ReadStatus()
        Assert.That(StatData(20) + 256 * StatData(21), [Is].EqualTo(777))
    End Sub

    <Test>
    Public Sub ModemUpdateSentInBlocks()
        Dim file As String = IO.Path.Combine(TestSupport.WorkDir, "modem.bin")
        IO.File.WriteAllBytes(file, Enumerable.Range(0, 300).Select(Function(i) CByte(i Mod 251)).ToArray())
        TestSupport.FileAnswer = file
        TestSupport.Main.ModemUpdateMenuItem.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Modem update sent: 3 blocks (300 bytes)"))
    End Sub
End Class

''' <summary>Over the serial bridge of ../shared/serial to a logger without a modem: Programme V9000, a factory
''' command with a wrong serial number, and Battery Calibrate's 11-byte reply (over TCP the program
''' waits for 15 bytes, so that layout is a serial one).</summary>
Public Class ProgrammeTests
    Private Const Device As String = "/dev/ttyUSB4"
    Private Shared Socat As Process
    Private Shared ReadOnly Good As String() = {":10000000000102030405060708090A0B0C0D0E0F78", ":0400100010111213A6", ":00000001FF"}

    <OneTimeSetUp>
    Public Sub StartSerialBridge()
        Socat = StandIn.SerialBridge(StandIn.Start("nomodem"), Device)
        CommPortNumber = Device
        FactoryToolTests.EngineeringMenus(True)
    End Sub

    <OneTimeTearDown>
    Public Sub StopSerialBridge()
        FactoryToolTests.EngineeringMenus(False)
        StandIn.StopBridge(Socat, Device)
        StandIn.Stop()
        CommPortNumber = ""
    End Sub

    Private Shared Function Programme(ByVal records As String()) As Vib9000.bootload
        Dim file As String = IO.Path.Combine(TestSupport.WorkDir, "v9000.hex")
        IO.File.WriteAllLines(file, records)
        IO.File.Delete(IO.Path.Combine(TestSupport.WorkDir, "firmware.hex"))
        TestSupport.Main.ProgrammeV9000ToolStripMenuItem.PerformClick()
        TestSupport.FileAnswer = file
        Vib9000.My.MyProject.Forms.bootload.Button1.PerformClick()
        Return Vib9000.My.MyProject.Forms.bootload
    End Function

    <Test>
    Public Sub ProgrammeSendsFileToTheEnd()
        Dim form = Programme(Good)
        Assert.That(FactoryToolTests.LastMessage(), [Is].EqualTo("Programming complete: 3 records sent"))
        Assert.That(form.ProgressBar1.Value, [Is].EqualTo(3))
        ' The boot loader keeps every record since the last end record (an earlier stopped transfer too).
        Dim kept As String() = IO.File.ReadAllLines(IO.Path.Combine(TestSupport.WorkDir, "firmware.hex"))
        Assert.That(kept.Skip(kept.Length - 3), [Is].EqualTo(Good))
    End Sub

    ''' <summary>A record the boot loader does not answer with "B2" (its HEX checksum is wrong)
    ''' stops the transfer there.</summary>
    <Test>
    Public Sub MissingB2ReplyStopsTransfer()
        Dim form = Programme({Good(0), ":0400100010111213A2", Good(2)})
        Assert.That(FactoryToolTests.LastMessage(), [Is].EqualTo("No reply from the boot loader at record 2 of 3: programming stopped"))
        Assert.That(form.ProgressBar1.Value, [Is].EqualTo(1))
        Assert.That(IO.File.Exists(IO.Path.Combine(TestSupport.WorkDir, "firmware.hex")), [Is].False)
    End Sub

    ''' <summary>A factory command with another serial number gets no reply and changes nothing.</summary>
    <Test>
    Public Sub WrongSerialNumberRefused()
        TestSupport.Main.SerialNumberToolStripMenuItem1.PerformClick()
        Dim form = Vib9000.My.MyProject.Forms.logSerial
        FactoryToolTests.ReadStatus()
        Dim serial As Integer = StatData(0) + 256 * StatData(1)
        form.NumericUpDown3.Value = serial + 1
        form.NumericUpDown1.Value = 999
        form.Button1.PerformClick()
        Assert.That(FactoryToolTests.LastMessage(), [Is].EqualTo("Serial number not confirmed: check the serial number"))
        Assert.That(form.Label1.Text, [Is].EqualTo("Serial number: " & serial))
    End Sub

    <Test>
    Public Sub BatteryCalibrateLoggerOnlyReply()
        Assert.That(FactoryToolTests.BatteryCalibrate(), [Is].EqualTo("Battery Calibration Set" & vbCr & vbCr & "Reading: 187 2" & vbCr & "Offset: previous 128 new 170"))
    End Sub
End Class
