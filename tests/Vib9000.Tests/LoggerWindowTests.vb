' The logger windows, opened from their menus, against the stand-in
' logger over TCP.
Imports System.IO

''' <summary>
''' Drives each logger window by clicking its menu item and pumping messages so the form can load,
''' then checks grids, labels, text boxes, collected messages and files written to
''' TestSupport.WorkDir. Connect restarts StandIn and reconnects TCP before every test, and some
''' tests restart it again with a named mode such as "nomodem". CloseWindows closes every MDI child
''' not named LogTCPConnect, so each test gets fresh windows. Several tests check one window through
''' another: State after Operate, or a Flash Read dump at an address taken from Status data or the
''' system log array. Engineering menus are switched on through FactoryToolTests.EngineeringMenus
''' and switched off again in Finally blocks, so later tests see the normal menus.
''' </summary>
Public Class LoggerWindowTests
    Private m As Vib9000.vib9000Parent
    Private F As Vib9000.My.MyProject.MyForms

    <SetUp>
    Public Sub Connect()
        StandIn.Start()
        StandIn.ConnectTcp()
        ' Both shortcuts are read again before every test, after the TCP connection is made.
        m = TestSupport.Main
        F = Vib9000.My.MyProject.Forms
        TestSupport.Messages.Clear()
    End Sub

    <TearDown>
    Public Sub CloseWindows()
        ' ToList takes a snapshot first, because closing a child changes MdiChildren while the
        ' loop runs; the window named LogTCPConnect is left open.
        For Each w As Form In m.MdiChildren.Where(Function(c) c.Name <> "LogTCPConnect").ToList()
            w.Close()
        Next
        ' Gives the closes time to finish before the next test's SetUp runs.
        TestSupport.Pump(100)
    End Sub

    ''' <summary>Closes a window and lets it go, so the menu opens a fresh one.</summary>
    Private Sub Shut(ByVal w As Form)
        w.Close()
        TestSupport.Pump(100)
    End Sub

    ''' <summary>Uses a menu item and lets its window load.</summary>
    Private Sub Open(ByVal item As ToolStripMenuItem)
        item.PerformClick()
        TestSupport.Pump(200)
    End Sub

    Private Function Row(ByVal grid As DataGridView, ByVal name As String) As String
        ' Finds the first row whose column 0 equals name and returns its column 1 text; First
        ' throws if no row matches, which fails the test.
        Return grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = name).Cells(1).Value.ToString()
    End Function

    Private Function Column(ByVal grid As DataGridView, ByVal c As Integer) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(c).Value)).ToList()
    End Function

    Private Sub Operate(ByVal action As Integer)
        Open(m.ToolStripMenuItem2)
        ' 1 clicks Button1 (start logging) and any other value clicks Button2 (stop), as
        ' OperateStopsAndStartsLoggingAsStatusShows shows, so Operate(2) stops and Operate(1)
        ' starts.
        If action = 1 Then F.operate.Button1.PerformClick() Else F.operate.Button2.PerformClick()
        Shut(F.operate)
    End Sub

    <Test>
    Public Sub StatusShowsLoggerValuesAndGps()
        Open(m.StatusToolStripMenuItem1)
        Dim g = F.status.DataGridView1
        Assert.That(F.status.Visible)
        ' Expects the numeric value of LoggerID from its 17th character on; Val drops leading
        ' zeros, so "00123" is shown as "123".
        Assert.That(Row(g, "Serial Number"), [Is].EqualTo(CStr(Val(Mid(Vib9000.Util1.LoggerID, 17)))))
        Assert.That(Row(g, "State"), [Is].EqualTo("Logging"))
        Assert.That(Row(g, "Battery"), Does.EndWith(" V"))
        Assert.That(Row(g, "Memory Used"), Does.EndWith("%"))
        Assert.That(Row(g, "GPS"), [Is].EqualTo("Fitted"))
        Assert.That(Row(g, "Latitude"), Does.Contain(Chr(176)))
        Assert.That(Row(g, "Satellites"), [Is].Not.Empty)
    End Sub

    <Test>
    Public Sub OperateStopsAndStartsLoggingAsStatusShows()
        Open(m.ToolStripMenuItem2)
        Assert.That(F.operate.Label2.Text, [Is].EqualTo("Logger: Logging"))
        F.operate.Button2.PerformClick()
        Assert.That(F.operate.Label2.Text, [Is].EqualTo("Logger: Standby"))
        ' Status is opened again after each click so its State row is read fresh from the logger,
        ' not from the Operate label.
        Open(m.StatusToolStripMenuItem1)
        Assert.That(Row(F.status.DataGridView1, "State"), [Is].EqualTo("Standby"))
        F.operate.Button1.PerformClick()
        Assert.That(F.operate.Label2.Text, [Is].EqualTo("Logger: Logging"))
        Open(m.StatusToolStripMenuItem1)
        Assert.That(Row(F.status.DataGridView1, "State"), [Is].EqualTo("Logging"))
    End Sub

    <Test>
    Public Sub RealTimeDataUpdatesEachSecondUntilClosed()
        Dim seen As New List(Of String)
        ' A form Timer ticks on the UI thread, so it keeps running while Open waits on the window.
        Dim t As New Timer With {.Interval = 1000}
        AddHandler t.Tick, Sub()
                               Dim w = F.logRunData
                               ' Each sample records whether RadioButton1 is visible and every
                               ' value in grid column 1, so a change in either counts as an
                               ' update.
                               seen.Add(w.RadioButton1.Visible & " " & String.Join(" ", Column(w.DataGridView1, 1)))
                               ' With the single-line If, both t.Stop and w.Close run only on the
                               ' fourth sample, which ends Open.
                               If seen.Count = 4 Then t.Stop() : w.Close()
                           End Sub
        t.Start()
        Open(m.RunningToolStripMenuItem) ' returns once the window is closed
        ' Stops the timer even if the window closed some other way before four samples.
        t.Stop()
        Assert.That(Vib9000.Util1.FormOpen, [Is].EqualTo(0))
        Assert.That(seen.Count, [Is].EqualTo(4))
        ' At least 3 distinct samples out of 4 means the data changed in most seconds; on failure
        ' the message lists all samples.
        Assert.That(seen.Distinct().Count(), [Is].GreaterThanOrEqualTo(3), String.Join(" | ", seen))
        Assert.That(TestSupport.Messages, [Is].Empty)
    End Sub

    <Test>
    Public Sub RunningNeedsRunMode()
        ' Logging is stopped first so that the Running item meets a logger that is not in run
        ' mode.
        Operate(2)
        FactoryToolTests.EngineeringMenus(True)
        Try
            Open(m.RunningToolStripMenuItem1)
            ' The warning may come after the window loads, so it gets extra time before Messages
            ' is checked.
            TestSupport.Pump(300)
            Assert.That(TestSupport.Messages, Has.Member("Logger not in run mode"))
        Finally
            FactoryToolTests.EngineeringMenus(False)
        End Try
    End Sub

    <Test>
    Public Sub EventLocationSetReadsBack()
        Open(m.LocationToolStripMenuItem1)
        F.LogLocation.TextBox1.Text = "North Gate 7"
        ' Button2 sends the location; the window is then shut and opened again so that the text
        ' box is filled from the logger.
        F.LogLocation.Button2.PerformClick()
        Shut(F.LogLocation)
        Open(m.LocationToolStripMenuItem1)
        Assert.That(F.LogLocation.TextBox1.Text, [Is].EqualTo("North Gate 7"))
        ' The next event (the stand-in records one when logging stops) carries it in header bytes 64-79.
        Open(m.StatusToolStripMenuItem1)
        ' StatData is filled by opening Status; bytes 10-12 are little-endian, so 0, &H20, 1 give
        ' 32*256 + 65536 = &H12000.
        Dim sd = Vib9000.Util1.StatData
        Dim addr = sd(10) + 256 * sd(11) + 65536 * sd(12)
        ' Stopping logging records the event whose header is read next.
        Operate(2)
        FactoryToolTests.EngineeringMenus(True)
        Try
            Open(m.FlashReadToolStripMenuItem)
            F.FlashRead.TextBox1.Text = Hex(addr)
            F.FlashRead.Button1.PerformClick()
            ' The name is padded to 16 characters, one per header byte, and each becomes two hex
            ' digits joined by spaces.
            Dim name = String.Join(" ", "North Gate 7    ".Select(Function(c) AscW(c).ToString("X2")))
            Assert.That(F.FlashRead.TextBox2.Lines(4), [Is].EqualTo(Hex(addr + 64).PadLeft(8, "0"c) & ": " & name & " "))
        Finally
            FactoryToolTests.EngineeringMenus(False)
        End Try
    End Sub

    <Test>
    Public Sub SetClockReadsBackPcTime()
        Open(m.SetClockToolStripMenuItem)
        F.LogTime.Button1.PerformClick()
        ' Cleared so that the text checked next can only come from the read (Button3), not from
        ' the set (Button1).
        F.LogTime.Label2.Text = ""
        F.LogTime.Button3.PerformClick()
        Dim n = DateTime.Now
        ' Day, month and year minus 2000 are joined as integers, so a 5 is written "5", not "05";
        ' minutes are left out so the check still passes when a minute turns over between the
        ' click and Now.
        Assert.That(F.LogTime.Label2.Text, Does.Contain(" " & n.Day & "/" & n.Month & "/" & (n.Year - 2000) & " " & n.Hour & ":"))
    End Sub

    <Test>
    Public Sub SetModemKeepsPhoneNumbers()
        Open(m.ToolStripMenuItem1)
        F.ModemSet.TextBox1.Text = "07700900001"
        F.ModemSet.TextBox2.Text = "07700900002"
        F.ModemSet.TextBox3.Text = "+441632960003"
        F.ModemSet.Button2.PerformClick()
        Shut(F.ModemSet)
        ' Reopening reads the numbers back from the logger, not from the closed window's text
        ' boxes.
        Open(m.ToolStripMenuItem1)
        Assert.That({F.ModemSet.TextBox1.Text, F.ModemSet.TextBox2.Text, F.ModemSet.TextBox3.Text}, [Is].EqualTo({"07700900001", "07700900002", "+441632960003"}))
    End Sub

    <Test>
    Public Sub SetModemWithoutModemReportsTheShortReply()
        ' A logger without a modem answers CM with 4 bytes instead of 51 (TCPComms waits out its tries).
        StandIn.Start("nomodem")
        StandIn.ConnectTcp()
        Open(m.ToolStripMenuItem1)
        Assert.That(TestSupport.Messages, Has.Member("Unable to read modem settings"))
        ' The short reply leaves the first number box empty.
        Assert.That(F.ModemSet.TextBox1.Text, [Is].Empty)
    End Sub

    <Test>
    Public Sub EmptyLoggerHasNoEventsAndNoSystemLog()
        StandIn.Start("noevents")
        StandIn.ConnectTcp()
        Open(m.SystemLogToolStripMenuItem)
        F.systemlog.Button1.PerformClick()
        Assert.That(F.systemlog.Label1.Text, [Is].EqualTo("No system Log events"))
        Assert.That(F.SysLog.Visible, [Is].False)
        Open(m.IndexToolStripMenuItem1)
        TestSupport.Pump(300)
        Assert.That(TestSupport.Messages, Has.Member("No Events in Logger"))
    End Sub

    <Test>
    Public Sub SystemLogListsStartStopRestartSavesExportsAndClears()
        ' Stop, start and stop again so the log holds start and end records.
        Operate(2)
        Operate(1)
        Operate(2)
        FactoryToolTests.EngineeringMenus(True)
        Open(m.RestartLoggerToolStripMenuItem)
        F.LogRestart.Button1.PerformClick()
        FactoryToolTests.EngineeringMenus(False)
        Assert.That(F.LogRestart.Label2.Text, [Is].EqualTo("Logger restarted"))
        Open(m.SystemLogToolStripMenuItem)
        F.systemlog.Button1.PerformClick()
        Dim msgs = Column(F.SysLog.DataGridView1, 5)
        Assert.That(msgs, Has.Member(" Logging start"))
        Assert.That(msgs, Has.Member(" Logging end - Remote off"))
        ' The restart's record is the newest, so it is the last grid row.
        Assert.That(msgs.Last(), [Is].EqualTo(" Switch on"))
        Dim vsl = Path.Combine(TestSupport.WorkDir, "log.vsl")
        Dim csv = Path.Combine(TestSupport.WorkDir, "log.csv")
        TestSupport.FileAnswer = vsl
        F.SysLog.Button1.PerformClick()
        TestSupport.FileAnswer = csv
        F.SysLog.Button2.PerformClick()
        ' The saved file holds 16 bytes per grid row plus one more byte.
        Assert.That(New FileInfo(vsl).Length, [Is].EqualTo(16 * msgs.Count + 1))
        Assert.That(File.ReadAllText(csv), Does.Contain(", Logging end - Remote off"))
        ' Five lines of heading, then every grid row.
        Assert.That(File.ReadAllLines(csv).Skip(5).Select(Function(l) l.Split(","c).Last()), [Is].EqualTo(msgs))
        ' Clear leaves only the logger's own "System log cleared" record.
        Shut(F.SysLog)
        ' Button3 clears the log and Button1 loads it again, opening SysLog afresh after the Shut.
        F.systemlog.Button3.PerformClick()
        F.systemlog.Button1.PerformClick()
        Assert.That(F.systemlog.Label1.Text, [Is].EqualTo("1 System log Events"))
        Assert.That(Column(F.SysLog.DataGridView1, 5), [Is].EqualTo({" System log cleared"}))
    End Sub

    <Test>
    Public Sub FullSystemLogListsEachRecordOnce()
        StandIn.Start("fullsyslog")
        StandIn.ConnectTcp()
        Open(m.SystemLogToolStripMenuItem)
        F.systemlog.Button1.PerformClick()
        ' 4096 rows and the "of" count show that each record is listed once.
        Assert.That(F.SysLog.DataGridView1.Rows.Count, [Is].EqualTo(4096))
        Assert.That(F.SysLog.Label2.Text, [Is].EqualTo("4096 of 4096 system log events"))
    End Sub

    <Test>
    Public Sub ViewSystemLogFileShowsTheSavedGrid()
        Open(m.SystemLogToolStripMenuItem)
        F.systemlog.Button1.PerformClick()
        ' Columns 1 to 5 of every row are kept, to compare with the grid rebuilt from the file.
        Dim before = Enumerable.Range(1, 5).Select(Function(c) Column(F.SysLog.DataGridView1, c)).ToList()
        Dim vsl = Path.Combine(TestSupport.WorkDir, "view.vsl")
        TestSupport.FileAnswer = vsl
        F.SysLog.Button1.PerformClick()
        Shut(F.SysLog)
        TestSupport.FileAnswer = vsl
        ' This item loads the file named by FileAnswer into SysLog.
        Open(m.ToolStripMenuItem4)
        Dim after = Enumerable.Range(1, 5).Select(Function(c) Column(F.SysLog.DataGridView1, c)).ToList()
        Assert.That(after, [Is].EqualTo(before))
        Assert.That(before(4), Has.Member(" Logging start"))
        ' A grid loaded from a file shows only the count, with no "of" total.
        Assert.That(F.SysLog.Label2.Text, [Is].EqualTo(before(0).Count & " system log events"))
        ' Saved again from the file's grid: the same file.
        Dim again = Path.Combine(TestSupport.WorkDir, "again.vsl")
        TestSupport.FileAnswer = again
        F.SysLog.Button1.PerformClick()
        ' The save must match the first file byte for byte.
        Assert.That(File.ReadAllBytes(again), [Is].EqualTo(File.ReadAllBytes(vsl)))
        ' Email records (codes &H61, &H62) carry bit 5 as alarms do.
        Dim mail = Path.Combine(TestSupport.WorkDir, "mail.vsl")
        ' Two 16-byte records and one trailing byte, the same length rule the save meets.
        File.WriteAllBytes(mail, {&H61, 0, &H16, &H12, &H26, &H10, &H20, &H30, 0, 1, 20, 0, 0, 0, 0, 0,
                                  &H62, 0, &H16, &H12, &H26, &H10, &H21, 0, 0, 1, 22, 0, 0, 0, 0, 0, 0})
        Shut(F.SysLog)
        TestSupport.FileAnswer = mail
        Open(m.ToolStripMenuItem4)
        Assert.That(Column(F.SysLog.DataGridView1, 3), [Is].EqualTo({"E097", "E098"}))
        Assert.That(Column(F.SysLog.DataGridView1, 5), [Is].EqualTo({" Email sending", " Email sent"}))
    End Sub

    <Test>
    Public Sub BriefStatusShowsState()
        FactoryToolTests.EngineeringMenus(True)
        Try
            ' This item opens StatusBrief.
            Open(m.SyslogToolStripMenuItem)
            Assert.That(Row(F.StatusBrief.DataGridView1, "State"), [Is].EqualTo("Logging"))
            Assert.That(Row(F.StatusBrief.DataGridView1, "Memory"), Does.EndWith(" %"))
        Finally
            FactoryToolTests.EngineeringMenus(False)
        End Try
    End Sub

    <Test>
    Public Sub FlashReadDumpsTheSystemLogRecords()
        Open(m.SystemLogToolStripMenuItem)
        F.systemlog.Button1.PerformClick()
        ' The first system log record, SLarray(0, 1..16), written as the dump writes bytes.
        Dim first = String.Join(" ", Enumerable.Range(1, 16).Select(Function(j) CInt(F.SysLog.SLarray(0, j)).ToString("X2")))
        FactoryToolTests.EngineeringMenus(True)
        Try
            Open(m.FlashReadToolStripMenuItem)
            F.FlashRead.TextBox1.Text = "20000"
            ' 128 lines of 16 bytes come to 2048 bytes, so the last line starts at &H20000 + &H7F0
            ' = &H207F0.
            F.FlashRead.NumericUpDown1.Value = 2
            F.FlashRead.Button1.PerformClick()
            Dim lines = F.FlashRead.TextBox2.Lines.Where(Function(l) l <> "").ToArray()
            Assert.That(lines.Length, [Is].EqualTo(128))
            ' The dump at &H20000 must begin with the first system log record.
            Assert.That(lines(0), [Is].EqualTo("00020000: " & first & " "))
            Assert.That(lines(127), Does.StartWith("000207F0: "))
        Finally
            FactoryToolTests.EngineeringMenus(False)
        End Try
    End Sub
End Class
