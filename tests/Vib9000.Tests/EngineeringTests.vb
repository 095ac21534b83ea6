' Jobs 21, 23, 25-31: About's three clicks show the engineering menus; each tool, started from its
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

    <OneTimeSetUp>
    Public Sub ShowMenusAndConnect()
        TestSupport.Main.AboutToolStripMenuItem1.PerformClick()
        AboutTests.ClickVersion(3)
        F.AboutBox1.Close()
        StandIn.Start()
        StandIn.ConnectTcp()
    End Sub

    <OneTimeTearDown>
    Public Sub HideMenusAndStop()
        TestSupport.Main.AboutToolStripMenuItem1.PerformClick()
        AboutTests.ClickVersion(1)
        F.AboutBox1.Close()
        StandIn.Stop()
    End Sub

    Private Shared Function LastMessage() As String
        TestSupport.Pump(300)
        Return TestSupport.Messages.Last()
    End Function

    Private Shared Sub ReadStatus()
        logstatus(0)
        Assert.That(StatData.Length, [Is].GreaterThan(47))
    End Sub

    <Test>
    Public Sub CalibrationDateIsSet()
        TestSupport.Main.CalibrationDateToolStripMenuItem.PerformClick()
        Dim form = F.logcalibrate
        form.NumericUpDown1.Value = 7
        form.NumericUpDown2.Value = 2031
        form.Button1.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Calibration date set"))
        Assert.That(form.Label1.Text, [Is].EqualTo("Calibration due: 7/2031"))
        form.Close()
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
        form.Close()
        ReadStatus()
        Assert.That(System.Text.Encoding.ASCII.GetString(StatData, 32, 16), [Is].EqualTo("North quarry    "))
    End Sub

    <Test>
    Public Sub LoggerTypeIsSet()
        TestSupport.Main.LoggerTypeToolStripMenuItem1.PerformClick()
        Dim form = F.LogType
        form.CheckBox1.Checked = True
        form.CheckBox5.Checked = False
        form.Button1.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Logger type set"))
        Assert.That(form.Label1.Text, Does.StartWith("Logger type: CH A+B"))
        form.Close()
        ReadStatus()
        Assert.That(StatData(6) And (b1 Or b6), [Is].EqualTo(b1))
    End Sub

    ''' <summary>Sets a new serial number; a command carrying a serial number other than the
    ''' logger's is refused and changes nothing.</summary>
    <Test>
    Public Sub SerialNumberIsSetAndWrongSerialRefused()
        TestSupport.Main.SerialNumberToolStripMenuItem1.PerformClick()
        Dim form = F.logSerial
        Dim old As Integer = form.NumericUpDown3.Value
        form.NumericUpDown3.Value = old + 1
        form.NumericUpDown1.Value = 4321
        form.Button1.PerformClick()
        Assert.That(LastMessage(), Does.StartWith("Serial number does not match the logger"))
        Assert.That(form.Label1.Text, [Is].EqualTo("Serial number: " & old))
        form.NumericUpDown1.Value = 4321
        form.Button1.PerformClick()
        Assert.That(LastMessage(), [Is].EqualTo("Serial number set"))
        form.Close()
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
        form.Close()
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
