' Event windows against the stand-in logger: Logger > Index, an event downloaded
' by double-click, its window's Save / Export / raw data / location, File > Open, dropped files and
' File > Download Events; then the rules they rest on.
Imports System.IO
Imports System.Reflection
Imports Vib9000

Public Class EventTests
    Private Shared Dir As String
    Private Shared ReadOnly Property M As vib9000Parent
        Get
            Return TestSupport.Main
        End Get
    End Property

    <OneTimeSetUp>
    Public Sub StartLogger()
        Dir = Path.Combine(TestSupport.WorkDir, "events")
        Directory.CreateDirectory(Dir)
        StandIn.Start()
        StandIn.ConnectTcp()
        M.IndexToolStripMenuItem1.PerformClick()
        TestSupport.Pump(200)
    End Sub

    <OneTimeTearDown>
    Public Sub StopLogger()
        StandIn.Stop()
        Util1.CommPortNumber = ""
    End Sub

    <SetUp>
    Public Sub Clean()
        For Each f In M.MdiChildren.Where(Function(c) TypeOf c Is eventheader)
            f.Close()
        Next
        TestSupport.Pump(100)
        TestSupport.Messages.Clear()
    End Sub

    ' The index window Logger > Index opened.
    Private Shared Function OpenIndex() As index
        Return Vib9000.My.MyProject.Forms.index
    End Function

    Private Shared Sub CellEvent(ByVal g As DataGridView, ByVal name As String, ByVal row As Integer)
        g.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {New DataGridViewCellEventArgs(0, row)})
        TestSupport.Pump(100)
    End Sub

    ' Double-click on the index row of event n: the event window it downloads into.
    Private Shared Function Download(ByVal n As Integer) As eventheader
        Dim ix = OpenIndex()
        Dim row = ix.DataGridView1.Rows.Cast(Of DataGridViewRow).First(Function(r) CInt(r.Cells(0).Value) = n).Index
        CellEvent(ix.DataGridView1, "OnCellDoubleClick", row)
        Return LastEventWindow()
    End Function

    Private Shared Function LastEventWindow() As eventheader
        Return M.MdiChildren.OfType(Of eventheader).Last()
    End Function

    ' The window's summary: title and every cell of its grids.
    Private Shared Function Summary(ByVal ev As eventheader) As String
        Dim s As String = ev.Text
        For Each g In {ev.DataGridView1, ev.DataGridView2, ev.DataGridView3, ev.DataGridView4, ev.DataGridView5}
            For Each r As DataGridViewRow In g.Rows
                For Each c As DataGridViewCell In r.Cells
                    s &= "|" & CStr(c.Value)
                Next
            Next
        Next
        Return s
    End Function

    Private Shared Function Answer(ByVal name As String) As String
        Dim f = Path.Combine(Dir, name)
        File.Delete(f)
        TestSupport.FileAnswer = f
        Return f
    End Function

    ' The index lists every stand-in event; a click selects and a second click deselects;
    ' a double-click downloads the event into its window.
    <Test>
    Public Sub IndexListsEventsAndDoubleClickOpensOne()
        Dim ix = OpenIndex()
        Dim g = ix.DataGridView1
        Assert.That(g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells(0).Value)).ToArray(), [Is].EqualTo({1, 2, 3, 4, 5, 6}))
        Assert.That(g.Rows(1).Cells(3).Value, [Is].EqualTo("Trig. A, Trig. B"))
        CellEvent(g, "OnCellClick", 1)
        Assert.That(g.Rows(1).Cells(13).Value, [Is].EqualTo("Selected"))
        CellEvent(g, "OnCellClick", 1)
        Assert.That(g.Rows(1).Cells(13).Value, [Is].EqualTo(""))
        CellEvent(g, "OnCellDoubleClick", 1)
        Dim ev = LastEventWindow()
        Assert.That(ev.Text, Does.StartWith("Event 2 Summary North Gate"))
        Assert.That(ev.DataGridView1.Rows(5).Cells(1).Value, [Is].EqualTo(g.Rows(1).Cells(1).Value))
        Assert.That(ev.DataGridView5.Visible, "GPS grid")
        Assert.That(ev.Button2.Enabled And ev.Button3.Enabled And ev.Button4.Enabled)
        Assert.That(TestSupport.Messages, [Is].Empty)
    End Sub

    ' Save writes the event as .vib; File > Open of that file shows the same summary.
    <Test>
    Public Sub SaveThenOpenShowsSameSummary()
        Dim ev = Download(2)
        Dim f = Answer("saved2.vib")
        ev.Button2.PerformClick()
        Assert.That(File.ReadAllBytes(f), [Is].EqualTo(ev.Eventdata))
        TestSupport.FileAnswer = f
        M.OpenToolStripMenuItem.PerformClick()
        Dim opened = LastEventWindow()
        Assert.That(opened, [Is].Not.SameAs(ev))
        Assert.That(Summary(opened), [Is].EqualTo(Summary(ev)))
        Assert.That(TestSupport.Messages, [Is].Empty)
    End Sub

    ' Each dropped .vib opens its own window; other files are skipped.
    <Test>
    Public Sub DroppedVibFilesOpenOneWindowEach()
        Dim a = Path.Combine(Dir, "drop1.vib"), b = Path.Combine(Dir, "drop4.vib"), t = Path.Combine(Dir, "note.txt")
        File.WriteAllBytes(a, Download(1).Eventdata)
        File.WriteAllBytes(b, Download(4).Eventdata)
        File.WriteAllText(t, "x")
        M.MdiChildren.Where(Function(c) TypeOf c Is eventheader).ToList().ForEach(Sub(c) c.Close())
        Dim data As New DataObject(DataFormats.FileDrop, New String() {a, t, b})
        Dim args As New DragEventArgs(data, 0, 10, 10, DragDropEffects.Link, DragDropEffects.Link)
        GetType(Form).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(M, {args})
        Dim titles = M.MdiChildren.OfType(Of eventheader).Select(Function(e) e.Text.Substring(0, 7))
        Assert.That(titles, [Is].EquivalentTo({"Event 1", "Event 4"}))
    End Sub

    ' Export writes the CSV ExportEvent defines: header lines, then one line a record of
    ' the waveform (channel A L,V,T and air overpressure).
    <Test>
    Public Sub ExportWritesWaveformCsv()
        Dim ev = Download(1)
        Dim d = ev.Eventdata
        Dim f = Answer("ev1.csv")
        ev.Button3.PerformClick()
        Dim lines = File.ReadAllLines(f)
        Assert.That(lines(0), [Is].EqualTo("V9000," & (d(4) + 256 * d(5))))
        Assert.That(lines(1), [Is].EqualTo("Event No.,1"))
        Assert.That(lines(2), [Is].EqualTo("Event Type,Trigger A "))
        Dim head = Array.IndexOf(lines, "time,,Channel A,,Air OP")
        Assert.That(lines(head + 1), [Is].EqualTo("seconds,L,V,T,Pa"))
        Dim records = CInt((d(32) + 256 * d(33) - 1) * 256 / 8)
        Assert.That(lines.Length, [Is].EqualTo(head + 2 + records + 1))
        Dim w = Function(i As Integer) (32768 + d(i) * 256 + d(i + 1)) Mod 65536 - 32768
        Dim rec = 100
        Dim cells = lines(head + 2 + rec).Split(","c)
        Assert.That(CDbl(cells(0)), [Is].EqualTo(0.1))
        Assert.That(CDbl(cells(1)), [Is].EqualTo(w(256 + rec * 8) * 0.025).Within(0.0001))
        Assert.That(CDbl(cells(4)), [Is].EqualTo(w(256 + rec * 8 + 6) * 0.1).Within(0.0001))
        Assert.That(TestSupport.Messages, [Is].EqualTo({"File written: " & f}))
    End Sub

    ' In test mode the raw data button writes the tag on a line of its own, the header
    ' lines, then every byte, 16 to a line.
    <Test>
    Public Sub RawDataWritesEveryByte()
        Util1.testmode = 1
        Try
            Dim ev = Download(4)
            Assert.That(ev.Button5.Visible)
            Dim f = Answer("raw4.csv")
            ev.Button5.PerformClick()
            Dim lines = File.ReadAllLines(f)
            Assert.That(lines.Take(2), [Is].EqualTo({"V9000", "Event Number,4"}))
            Dim data = lines.Skip(Array.IndexOf(lines, "", 8) + 1).Where(Function(l) l <> "").ToArray()
            Assert.That(data.Length, [Is].EqualTo((ev.Eventdata.Length + 15) \ 16))
            Assert.That(data(0).Split(","c).Skip(1).Take(16).Select(Function(x) CByte(x)), [Is].EqualTo(ev.Eventdata.Take(16)))
        Finally
            Util1.testmode = 0
        End Try
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal d As IntPtr) As Integer
    Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal d As IntPtr, ByVal w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef n As Integer) As Integer

    ''' <summary>Where a child window's frame stands among its siblings on the X server (0 = bottom),
    ''' that is, what the user sees in front.</summary>
    Private Shared Function XPlace(ByVal f As Form) As Integer
        Dim d = XOpenDisplay(IntPtr.Zero)
        Dim root, frame, up, kids As IntPtr, n As Integer
        XQueryTree(d, f.Handle, root, frame, kids, n)
        XQueryTree(d, frame, root, up, kids, n)
        XQueryTree(d, up, root, up, kids, n)
        Dim ids(n - 1) As IntPtr
        Runtime.InteropServices.Marshal.Copy(kids, ids, 0, n)
        XCloseDisplay(d)
        Return Array.IndexOf(ids, frame)
    End Function

    ' Location opens the editor with the event's name; Done puts the new name into header
    ' bytes 64-79, and Save keeps it.
    <Test>
    Public Sub LocationEditIsSaved()
        Dim ev = Download(1)
        ev.Button7.PerformClick()
        Dim ed = M.MdiChildren.OfType(Of EditLocation).Single()
        Assert.That(ed.TextBox1.Text, [Is].EqualTo(""))
        ed.TextBox1.Text = "East Wall"
        ed.Button1.PerformClick()
        TestSupport.Pump(100)
        Assert.That(ed.Visible, [Is].False)
        Assert.That(ev.Label4.Text, [Is].EqualTo("East Wall"))
        Dim f = Answer("loc1.vib")
        ev.Button2.PerformClick()
        Assert.That(Text.Encoding.ASCII.GetString(File.ReadAllBytes(f), 64, 16), [Is].EqualTo("East Wall       "))
        ' A second edit in the same window: the editor's window comes up in front of the event's.
        ev.Button7.PerformClick()
        TestSupport.Pump(100)
        Assert.That(ed.TextBox1.Text, [Is].EqualTo("East Wall"))
        Assert.That(XPlace(ed), [Is].GreaterThan(XPlace(ev)))
        ed.TextBox1.Text = "West Wall"
        ed.Button1.PerformClick()
        TestSupport.Pump(100)
        f = Answer("loc2.vib")
        ev.Button2.PerformClick()
        Assert.That(Text.Encoding.ASCII.GetString(File.ReadAllBytes(f), 64, 16), [Is].EqualTo("West Wall       "))
    End Sub

    ' Multi downloads inside its Load: its Exit button closes a finished one.
    Private Shared Sub EndMulti()
        Vib9000.My.MyProject.Forms.Multi.Button2.PerformClick()
        TestSupport.Pump(100)
    End Sub

    ' File > Download Events with the main window focused, as a user's menu click has it.
    Private Shared Function OpenDownloadSelect() As Vib9000.DownloadSelect
        TestSupport.FocusMain()
        M.DownloadEventsToolStripMenuItem.PerformClick()
        TestSupport.Pump(200)
        Return Vib9000.My.MyProject.Forms.DownloadSelect
    End Function

    ' Download Events, all events, save and export: one .vib and one .csv each.
    <Test>
    Public Sub DownloadAllSavesAndExportsEach()
        OpenIndex()
        Dim sub1 = Path.Combine(Dir, "all")
        Directory.CreateDirectory(sub1)
        Dim keep = Util1.VibFilePath
        Util1.VibFilePath = sub1
        Try
            Dim ds = OpenDownloadSelect()
            Assert.That(ds.Label4.Text, [Is].EqualTo(sub1 & "\"))
            ds.RadioButton2.Checked = True
            ds.CheckBox2.Checked = True
            ds.CheckBox3.Checked = True
            ds.TextBox1.Text = "site"
            ds.Button1.PerformClick()
            TestSupport.Pump(100)
            For n = 1 To 6
                Dim v = sub1 & "\site ev" & n & ".vib"
                Assert.That(File.Exists(v), v)
                Assert.That(File.ReadAllBytes(v)(2), [Is].EqualTo(n))
                Assert.That(File.Exists(sub1 & "\ev" & n & ".csv"), "csv " & n)
            Next
            Assert.That(Vib9000.My.MyProject.Forms.Multi.Label5.Text, [Is].EqualTo("Completed "))
            Assert.That(TestSupport.Messages, [Is].Empty)
        Finally
            Util1.VibFilePath = keep
            EndMulti()
        End Try
        ' Cancel while event 2 loads (1 kB a request): event 1 stays saved, no later one is.
        Dim sub2 = Path.Combine(Dir, "cancel")
        Directory.CreateDirectory(sub2)
        Dim keepBlocks = Util1.TCPMaxBlockSize
        Util1.VibFilePath = sub2
        Util1.TCPMaxBlockSize = 1
        Dim mf = Vib9000.My.MyProject.Forms.Multi
        Dim t As New Timer With {.Interval = 10}
        AddHandler t.Tick, Sub()
                               If mf.Label5.Text.StartsWith("Loading Event 2 ") Then t.Stop() : mf.Button2.PerformClick()
                           End Sub
        Try
            Dim ds = OpenDownloadSelect()
            ds.RadioButton2.Checked = True
            ds.CheckBox2.Checked = True
            ds.CheckBox3.Checked = False
            t.Start()
            ds.Button1.PerformClick()
            TestSupport.Pump(100)
            Assert.That(mf.IsDisposed)
            Assert.That(Directory.GetFiles(sub2).Select(Function(f) Path.GetFileName(f)), [Is].EqualTo({"ev1.vib"}))
        Finally
            t.Stop()
            Util1.VibFilePath = keep
            Util1.TCPMaxBlockSize = keepBlocks
        End Try
    End Sub

    ' Download Events with "selected": only the selected rows are downloaded, and each is deselected. Rows
    ' are clicked on a grid sorted down by Event No., then up again: a click toggles the event
    ' the row shows, so event 1, clicked once each way, ends unselected.
    <Test>
    Public Sub DownloadSelectedDeselectsItsRows()
        Dim g = OpenIndex().DataGridView1
        For Each r As DataGridViewRow In g.Rows
            If CStr(r.Cells(13).Value) = "Selected" Then CellEvent(g, "OnCellClick", r.Index)
        Next
        g.Sort(g.Columns(0), ComponentModel.ListSortDirection.Descending)
        CellEvent(g, "OnCellClick", 3)
        CellEvent(g, "OnCellClick", 1)
        CellEvent(g, "OnCellClick", 5)
        g.Sort(g.Columns(0), ComponentModel.ListSortDirection.Ascending)
        CellEvent(g, "OnCellClick", 0)
        Assert.That(g.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(13).Value) = "Selected").Select(Function(r) CInt(r.Cells(0).Value)), [Is].EqualTo({3, 5}))
        Dim sub1 = Path.Combine(Dir, "sel")
        Directory.CreateDirectory(sub1)
        Dim keep = Util1.VibFilePath
        Util1.VibFilePath = sub1
        Try
            Dim ds = OpenDownloadSelect()
            ds.RadioButton1.Checked = True
            ds.TextBox1.Text = ""
            ds.CheckBox2.Checked = True
            ds.CheckBox3.Checked = True
            ds.Button1.PerformClick()
            TestSupport.Pump(100)
            For n = 1 To 6
                Assert.That(File.Exists(sub1 & "\ev" & n & ".vib"), [Is].EqualTo(n = 3 Or n = 5), "vib " & n)
                Assert.That(File.Exists(sub1 & "\ev" & n & ".csv"), [Is].EqualTo(n = 3 Or n = 5), "csv " & n)
            Next
            Assert.That(g.Rows.Cast(Of DataGridViewRow).Count(Function(r) CStr(r.Cells(13).Value) = "Selected"), [Is].EqualTo(0))
            Assert.That({OpenIndex().IndexSelect(3), OpenIndex().IndexSelect(5)}, [Is].EqualTo({0, 0}))
        Finally
            Util1.VibFilePath = keep
            EndMulti()
        End Try
    End Sub

    Private Shared Function Charts() As List(Of Form)
        Return M.MdiChildren.Where(Function(f) TypeOf f Is FreqChart OrElse TypeOf f Is PeakChart OrElse TypeOf f Is HourChart).ToList()
    End Function

    ' Button4 opens the charts Multi prints for the event's type (Frequency: waveforms, one a
    ' channel; Peak Max.: contour A, A and B, continuous B; Hour Data: VDV), Button6 the peak chart
    ' of a VDV event with contour (&HE0); each holds the event's signal.
    <Test>
    Public Sub Button4OpensTheChartsOfTheType()
        Dim cases = {(1, "Frequency", "Frequency Channel A"), (2, "Frequency", "Frequency Channel A|Frequency Channel B"),
            (3, "Peak Max.", "Peak Max. Channel B"), (4, "Peak Max.", "Peak Max. Channel A"),
            (5, "Peak Max.", "Peak Max. Channel A|Peak Max. Channel B"), (6, "Hour Data", "Hour Data"), (0, "Hour Data", "Peak Max. Channel A")}
        For Each c In cases
            Charts().ForEach(Sub(f) f.Close())
            Dim ev = If(c.Item1 > 0, Download(c.Item1), ChartTests.OpenEvent(ChartTests.Hours(&HE0, 6, 120)))
            Assert.That(ev.Button4.Text, [Is].EqualTo(c.Item2))
            Assert.That(ev.Button6.Visible, [Is].EqualTo(c.Item1 = 0))
            If c.Item1 > 0 Then ev.Button4.PerformClick() Else ev.Button6.PerformClick()
            TestSupport.Pump(100)
            Dim shown = Charts()
            Assert.That(String.Join("|", shown.Select(Function(f) f.Text.Substring(f.Text.LastIndexOf(Left(c.Item3, 4)))).OrderBy(Function(t) t)), [Is].EqualTo(c.Item3), "event " & c.Item1)
            For Each f In shown
                Dim pg = CType(f.GetType().GetField("Page", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ChartPage)
                Assert.That(pg.Strips.Count, [Is].EqualTo(3))
                Assert.That(pg.Strips.All(Function(st) st(0).Y.Count > 0 AndAlso st(0).Y.Max() > 0), f.Text)
                ' Hour Data: no hour's VDV exceeds the cumulative VDV drawn on the same scale.
                If TypeOf f Is HourChart Then Assert.That(pg.Strips.All(Function(st) st(0).Y.Max() <= st(1).Y.Max()), f.Text)
            Next
        Next
        Charts().ForEach(Sub(f) f.Close())
    End Sub

    ' Newest job number of the CUPS printer PDF.
    Private Shared Function LastJob() As Integer
        Dim p = Process.Start(New ProcessStartInfo("lpstat", "-W all -o PDF") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim ms = Text.RegularExpressions.Regex.Matches(p.StandardOutput.ReadToEnd(), "^PDF-(\d+)", Text.RegularExpressions.RegexOptions.Multiline)
        p.WaitForExit()
        Return ms.Cast(Of Text.RegularExpressions.Match).Select(Function(x) CInt(x.Groups(1).Value)).DefaultIfEmpty(0).Max()
    End Function

    ' Download Events, print parts: print and print to PDF of the selected events 3 (continuous B) and 5
    ' (contour A and B): each chart Multi picks goes to the printer PrName and to a PDF named
    ' from the PDF prefix.
    <Test>
    Public Sub DownloadSelectedPrintsAndWritesPdfs()
        Dim g = OpenIndex().DataGridView1
        For Each r As DataGridViewRow In g.Rows
            If CStr(r.Cells(13).Value) = "Selected" Then CellEvent(g, "OnCellClick", r.Index)
        Next
        CellEvent(g, "OnCellClick", 2)
        CellEvent(g, "OnCellClick", 4)
        Dim sub1 = Path.Combine(Dir, "print")
        Directory.CreateDirectory(sub1)
        Dim keep = Util1.VibFilePath
        Util1.VibFilePath = sub1
        Util1.PrName = "PDF"
        Dim jobs = LastJob()
        Try
            Dim ds = OpenDownloadSelect()
            ds.RadioButton1.Checked = True
            ds.CheckBox1.Checked = True
            ds.CheckBox2.Checked = False
            ds.CheckBox3.Checked = False
            ds.CheckBox4.Checked = True
            ds.TextBox3.Text = "site"
            ds.Button1.PerformClick()
            TestSupport.Pump(100)
            Dim pdfs = {"ev3 Waveform B", "ev3 Peak B", "ev5 Waveform A", "ev5 Peak A", "ev5 Waveform B", "ev5 Peak B"}
            Assert.That(Directory.GetFiles(sub1).Select(Function(f) Path.GetFileName(f)), [Is].EquivalentTo(pdfs.Select(Function(f) "site " & f & ".pdf")))
            Assert.That(Directory.GetFiles(sub1).All(Function(f) New FileInfo(f).Length > 1000))
            ' A job a chart printed, and one a PDF (Mono hands CUPS the file it writes too).
            Assert.That(LastJob() - jobs, [Is].GreaterThanOrEqualTo(12), "print jobs")
            Assert.That(TestSupport.Messages, [Is].Empty)
        Finally
            Util1.VibFilePath = keep
            Util1.PrintPDFPrefix = ""
            EndMulti()
        End Try
    End Sub

    ' logindex skips index rows with a wrong sum, erased rows (bytes 9 and 10 = 255) and rows of
    ' zero size (byte 7 = 0), and lists the rows after them.
    <Test>
    Public Sub IndexSkipsBadErasedAndEmptyRows()
        Try
            StandIn.Start("badrows")
            StandIn.ConnectTcp()
            M.IndexToolStripMenuItem1.PerformClick()
            TestSupport.Pump(200)
            Assert.That(OpenIndex().DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CInt(r.Cells(0).Value)), [Is].EqualTo({1, 2, 3, 4, 5, 6, 10}))
        Finally
            StartLogger()
        End Try
    End Sub

    ' A .vib shorter than its 256-byte header: File > Open and a drop show a message and no event
    ' window for it; the drop goes on to the next file.
    <Test>
    Public Sub ShortFileOpensNoWindow()
        Dim f = Path.Combine(Dir, "short.vib"), good = Path.Combine(Dir, "good.vib")
        File.WriteAllBytes(good, Download(1).Eventdata)
        File.WriteAllBytes(f, New Byte(199) {})
        Clean()
        TestSupport.FileAnswer = f
        M.OpenToolStripMenuItem.PerformClick()
        TestSupport.Pump(100)
        Assert.That(M.MdiChildren.OfType(Of eventheader).Where(Function(e) e.Visible), [Is].Empty)
        Dim args As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {f, good}), 0, 10, 10, DragDropEffects.Link, DragDropEffects.Link)
        GetType(Form).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(M, {args})
        TestSupport.Pump(100)
        Assert.That(M.MdiChildren.OfType(Of eventheader).Count(Function(e) e.Visible), [Is].EqualTo(1))
        Assert.That(TestSupport.Messages, [Is].EqualTo({"Not an event file: " & f, "Not an event file: " & f}))
    End Sub

    ' ExportEvent's hourly layouts on events 3-6. &H30: hour maxima from block bytes 16-17; &H20:
    ' from 8-9; &HA0: A (8-9) then B (16-17), and B's words after A's in each record; one record a
    ' minute from 10:20 to 12:10. &H40: period and event VDV, each hour's VDV (8-13) with the
    ' cumulative VDV (ending at the event VDV), then 30 s records (the last hour one short) in 0.001.
    ' Then events opened from bytes, 26 hours from 10:00 to 12:00 the next day, A in mm/s, B in g:
    ' every hour is written (&H30's records, channel B's, in g), and Download Events' export
    ' (Multi) writes the same file.
    <Test>
    Public Sub ExportHourlyLayouts()
        Dim u = Util1.EUnits("", 1)
        For n = 3 To 6
            Dim ev = Download(n)
            Dim d = ev.Eventdata
            Dim f = Answer("hour" & n & ".csv")
            ev.Button3.PerformClick()
            Dim c = File.ReadAllLines(f)
            Dim b = ChartData.HourBlocks(d)
            Dim rec = If(n = 5, 12, 6)
            Dim cells = Function(i As Integer) c(i).Split(","c).Select(Function(x) If(x = "" Or x.Contains(":") Or x.Contains("/"), 0, CDbl(x))).ToArray()
            If n < 6 Then
                Dim h = Array.IndexOf(c, If(n = 5, "Date,Max Event Time,Cont. A" & u & "Date,Max Event Time,Cont. B" & u, "Date,Max Event Time,Cont." & u))
                For k = 0 To 2
                    Dim at = b(k) + If(n = 3, 16, 8)
                    Assert.That(cells(h + 1 + k)(3), [Is].EqualTo(Util1.evalue(d(at), d(at + 1), 1)).Within(0.0001), "event " & n)
                    If n = 5 Then Assert.That(cells(h + 1 + k)(6), [Is].EqualTo(Util1.evalue(d(at + 8), d(at + 9), 1)).Within(0.0001))
                Next
                Assert.That(c(h + 5), [Is].EqualTo(If(n = 5, ",,Cont. A" & u & ",,,Cont. B" & u, ",,Cont." & u)))
                Assert.That(c.Length - h - 7, [Is].EqualTo(110))
                Assert.That(c(h + 7 + 61), Does.StartWith("11:21:00,"))
                Dim r = b(0) + 32 + 21 * rec
                Assert.That(cells(h + 7 + 61).Skip(1), [Is].EqualTo(Enumerable.Range(0, rec \ 2).Select(Function(a) ChartData.EWord(d, r + 2 * a) * 0.025)).Within(0.0001))
            Else
                Dim uv = Util1.EUnits("", 8)
                Dim h = Array.IndexOf(c, ",,,16 Hour VDV" & uv & ",,,Event VDV" & uv)
                Assert.That(cells(h + 2)(5), [Is].EqualTo(Util1.evalue(d(51), d(50), 8)).Within(0.0006))
                Dim hr = Array.IndexOf(c, "Date,Time,X,Y,Z,X,Y,Z")
                Assert.That(c(hr - 1), [Is].EqualTo(",,,1 Hour VDV" & uv & ",,,Cumulative VDV" & uv))
                Assert.That(c(hr + 1).Split(","c)(1), [Is].EqualTo(Util1.Etime(d(b(0) + 14), d(b(0) + 15), 0)))
                Assert.That(cells(hr + 1)(2), [Is].EqualTo((d(b(0) + 9) * 256 + d(b(0) + 8)) * 0.001).Within(0.0001))
                Assert.That(cells(hr + b.Count)(5), [Is].EqualTo(cells(h + 2)(5)).Within(0.0006))
                Dim v = Array.IndexOf(c, ",X,Y,Z")
                Assert.That(c.Length - v - 1, [Is].EqualTo(80 + 120 + 19))
                Assert.That(c(v + 1 + 81), Does.StartWith("11:00:30,"))
                Assert.That(cells(v + 1 + 81).Skip(1), [Is].EqualTo(Enumerable.Range(0, 3).Select(Function(a) ChartData.EWord(d, b(0) + 38 + 2 * a) * 0.001)).Within(0.0001))
            End If
        Next
        For Each t In {&H30, &HA0, &H40}
            Dim per = If(t = &H40, 120, 60)
            Dim d = ChartTests.Hours(t, If(t = &HA0, 12, 6), per, 26)
            d(12) = &H21
            Dim f = Answer("night" & Hex(t) & ".csv")
            ChartTests.OpenEvent(d).Button3.PerformClick()
            Dim c = File.ReadAllLines(f)
            Dim v = Array.IndexOf(c, If(t = &H40, ",X,Y,Z", ",L,V,T"))
            Assert.That(c.Length - v - 1, [Is].EqualTo(26 * per - If(t = &H40, 0, 1)), Hex(t))
            ' Record 0 of hour 15 (00:00): 1500 counts.
            Dim a = 1500 * If(t = &H30, 0.0025, If(t = &H40, 0.001, 0.025))
            Dim row = c(v + 1 + 14 * per).Split(","c)
            Assert.That(row(0), [Is].EqualTo("00:00:00"), Hex(t))
            Assert.That(row.Skip(1).Select(Function(x) CDbl(x)), [Is].EqualTo({a, a, a, -3.75, -3.75, -3.75}.Take(If(t = &HA0, 6, 3))).Within(0.0001), Hex(t))
            Dim g = Path.Combine(Dir, "nightm" & Hex(t) & ".csv")
            GetType(Multi).GetMethod("ExportEvent", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New Multi With {.Eventdata = d}, {g})
            Assert.That(File.ReadAllLines(g), [Is].EqualTo(c), Hex(t))
        Next
    End Sub
End Class
