' Waveform charts, File > Print / Preview / Setup / Print to PDF, and the decoding
' rules the charts rest on (end marker, channel B offsets, two-channel &HA0, empty hour blocks).
Imports System.Drawing.Printing
Imports System.Reflection
Imports Vib9000

Public Class ChartTests
    ''' <summary>Pages of the preview dialogs the program showed (counted, then closed).</summary>
    Shared PreviewPages As New List(Of Integer)
    Shared WithEvents Answer As Timer

    ''' <summary>Header of event 7: type, units, start 15/06/25 10:00:00, no location.</summary>
    Shared Function Header(ByVal type As Integer, ByVal units As Integer, ByVal len As Integer) As Byte()
        Dim d(len - 1) As Byte
        d(2) = 7 : d(6) = type : d(12) = units
        d(16) = &H15 : d(17) = 6 : d(18) = &H25 : d(19) = &H10 : d(36) = &H15
        d(64) = 255 : d(&HC0) = 255
        Return d
    End Function

    Shared Sub Word(ByVal d() As Byte, ByVal i As Integer, ByVal v As Integer)
        d(i) = CByte((v >> 8) And 255) : d(i + 1) = CByte(v And 255)
    End Sub

    ''' <summary>1024 waveform records: A sines of 10/20/40 Hz (400 counts), B = -A/4, AOP 50.</summary>
    Shared Function Wave(ByVal type As Integer) As Byte()
        Dim rec As Integer = 2 * Util1.EChanCount(type)
        Dim d() As Byte = Header(type, &H11, 256 + 1024 * rec)
        d(32) = CByte(1 + 4 * rec) : d(33) = 0
        For k = 0 To 1023
            Dim i As Integer = 256 + k * rec
            For a = 0 To 2
                Dim v As Integer = CInt(400 * Math.Sin(2 * Math.PI * 10 * (2 ^ a) * k / 1000))
                Word(d, i + 2 * a, v)
                If (type And 2) = 2 Then Word(d, i + 6 + 2 * a, -v \ 4)
            Next
            If (type And 4) = 4 Then Word(d, i + rec - 2, 50)
        Next
        Return d
    End Function

    ''' <summary>
    ''' n hours from 10:00 (n = 2: to 12:00; n >= 14: the end is on the next day) of interval
    ''' records from byte 256, each hour closed by a 32-byte hour block (&amp;H80 first, 1 hour
    ''' values at 8-13, next address at 28); rec bytes a record, per records an hour, value of
    ''' record k of hour h = 100 * h + k (B words: negated).
    ''' VDV events (&amp;H40) add 60 contour records after their 120 VDV records.
    ''' </summary>
    Shared Function Hours(ByVal type As Integer, ByVal rec As Integer, ByVal per As Integer, Optional ByVal n As Integer = 2) As Byte()
        Dim vdv As Boolean = (type And &H40) = &H40
        Dim hourlen As Integer = rec * per + If(vdv And (type And &H20) = &H20, 360, 0)
        Dim d() As Byte = Header(type, &H88, 256 + n * (hourlen + 32))
        Dim e As Integer = (10 + n) Mod 24
        d(13) = 60 : d(39) = CByte((e \ 10) * 16 + e Mod 10) : d(36) = If(n < 14, &H15, &H16)
        Const S As Integer = &H10000
        d(26) = 1                                  'start address &H10000
        Dim pos As Integer = 256
        Dim link As Integer = 28
        For h = 1 To n
            For k = 0 To hourlen \ 2 - 1
                Word(d, pos + 2 * k, 100 * h + k \ (rec \ 2))
            Next
            If rec = 12 Then
                For k = 0 To per - 1
                    For a = 3 To 5
                        Word(d, pos + k * 12 + 2 * a, -(100 * h + k))
                    Next
                Next
            End If
            pos += hourlen
            d(link) = CByte((S + pos) And 255) : d(link + 1) = CByte(((S + pos) >> 8) And 255) : d(link + 2) = 1
            d(pos) = &H80
            Word(d, pos + 8, 0) : d(pos + 8) = CByte(h * 10 Mod 256) : d(pos + 10) = 20 : d(pos + 12) = 30
            link = pos + 28
            pos += 32
        Next
        d(link) = 255 : d(link + 1) = 255 : d(link + 2) = 255 : d(link + 3) = 254
        Return d
    End Function

    ''' <summary>Opens an event window for the bytes, as File > Open does.</summary>
    Shared Function OpenEvent(ByVal d() As Byte) As eventheader
        ReDim Util1.EvHeadData(256)
        Array.Copy(d, Util1.EvHeadData, 256)
        Dim ev As New eventheader
        ev.MdiParent = TestSupport.Main
        ev.Show()
        ev.evheadload(Util1.EvHeadData)
        ev.evload(d, d.Length - 1)
        Return ev
    End Function

    Shared Function Children(Of T As Form)() As List(Of T)
        Return TestSupport.Main.MdiChildren.OfType(Of T).ToList()
    End Function

    ''' <summary>Counts the pages of an open preview dialog through a PreviewPrintController,
    ''' answers an open print dialog with OK.</summary>
    Private Shared Sub Answer_Tick(sender As Object, e As EventArgs) Handles Answer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is PrintPreviewDialog Then
                Dim pd As PrintDocument = CType(f, PrintPreviewDialog).Document
                Dim c As New PreviewPrintController
                pd.PrintController = c
                pd.Print()
                PreviewPages.Add(c.GetPreviewPageInfo().Length)
                f.Close()
            ElseIf f.GetType().Name = "DialogForm" Then
                For Each fi In f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                    Dim dlg = TryCast(fi.GetValue(f), PrintDialog)
                    If dlg IsNot Nothing Then
                        Dim ok = GetType(PrintDialog).GetField("accept_button", BindingFlags.NonPublic Or BindingFlags.Instance)
                        CType(ok.GetValue(dlg), Button).PerformClick()
                    End If
                Next
            End If
        Next
    End Sub

    <OneTimeSetUp>
    Public Sub StartAnswer()
        Answer = New Timer With {.Interval = 150}
        Answer.Start()
    End Sub

    <OneTimeTearDown>
    Public Sub StopAnswer()
        Answer.Stop()
        TestSupport.Main.CloseAllToolStripMenuItem.PerformClick()
    End Sub

    ' The waveform button opens a chart for channel A and one for channel B, each with
    ' every record and the air overpressure strip; B reads the words after A's.
    <Test>
    Public Sub WaveformButtonOpensChartPerChannel()
        TestSupport.Main.CloseAllToolStripMenuItem.PerformClick()
        Dim ev = OpenEvent(Wave(&H96))
        ev.Button1.PerformClick()
        TestSupport.Pump(300)
        Dim charts = Children(Of chart)()
        Assert.That(charts.Count, [Is].EqualTo(2))
        Dim a = charts.Single(Function(c) c.Text.EndsWith("Channel A"))
        Dim b = charts.Single(Function(c) c.Text.EndsWith("Channel B"))
        Assert.That(a.Recs.Rows.Count, [Is].EqualTo(1024))
        Assert.That(a.Page.Strips.Count, [Is].EqualTo(4))
        ' sample 25 of the 10 Hz L sine is its crest: 400 counts of 0.025 mm/s
        Assert.That(a.Recs.Rows(25)(0), [Is].EqualTo(10.0).Within(0.001))
        Assert.That(b.Recs.Rows(25)(0), [Is].EqualTo(-2.5).Within(0.001))
        Assert.That(a.Recs.Rows(25)(3), [Is].EqualTo(5.0).Within(0.001))
        Assert.That(a.Page.Lines(2), Does.Contain("Resultant max"))
    End Sub

    ' File > Print Preview reaches the active chart (one page), File > Print to PDF writes
    ' ev7 Waveform A.pdf under PrintPDFPrefix, Print Setup keeps the chosen printer.
    <Test>
    Public Sub FileMenuPrintsActiveChart()
        Dim m = TestSupport.Main
        m.CloseAllToolStripMenuItem.PerformClick()
        Dim c As New chart
        c.evload(Wave(&H10), 0, 256 + 1024 * 6 - 1, "A", 0)
        c.Show()
        c.Activate()
        TestSupport.FocusMain()
        Assert.That(Form.ActiveForm, [Is].SameAs(m))
        Assert.That(m.ActiveMdiChild, [Is].SameAs(c))
        PreviewPages.Clear()
        m.PrintPreviewToolStripMenuItem.PerformClick()
        Assert.That(PreviewPages, [Is].EqualTo({1}))
        Util1.PrintPDFPrefix = TestSupport.WorkDir & "/"
        Dim fn = IO.Path.Combine(TestSupport.WorkDir, "ev7 Waveform A.pdf")
        m.PrintToPDFToolStripMenuItem.PerformClick()
        Assert.That(New IO.FileInfo(fn).Length, [Is].GreaterThan(1000))
        Util1.PrName = ""
        m.PrintSetupToolStripMenuItem.PerformClick()
        Assert.That(Util1.PrName, [Is].EqualTo("PDF"))
        Util1.PrintPDFPrefix = ""
    End Sub

    ' End marker &H80,&H02 ends a waveform; channel B of &H90 follows A's three words.
    <Test>
    Public Sub WaveformEndsAtMarker()
        Dim d = Wave(&H92)
        d(256 + 500 * 12) = &H80 : d(256 + 500 * 12 + 1) = 2
        Dim r = ChartData.Records(d, "B")
        Assert.That(r.Rows.Count, [Is].EqualTo(500))
        Assert.That(r.Note, Does.Contain("End marker at record 500"))
        Assert.That(r.Rows(25)(0), [Is].EqualTo(-2.5).Within(0.001))
    End Sub

    ' Two-channel contour (&HA0): B words follow A's in each 12-byte record, scaled by the high
    ' unit nibble; the peak chart reads the second hour from after the first hour block.
    <Test>
    Public Sub TwoChannelContourReadsBAfterA()
        Dim d = Hours(&HA0, 12, 60)
        Dim a = ChartData.Records(d, "A")
        Dim b = ChartData.Records(d, "B")
        ' hour 1: 60 records; hour 2 ends at 12:00:00 and gives one record less, as ExportEvent
        Assert.That(a.Rows.Count, [Is].EqualTo(119))
        Assert.That(a.Rows(0)(0), [Is].EqualTo(0.1).Within(0.0001))
        Assert.That(b.Rows(61)(2), [Is].EqualTo(-0.201).Within(0.0001))
        Dim p As New PeakChart
        p.evload(d, d.Length - 1, "B", 0)
        Assert.That(p.Recs.Rows(61)(2), [Is].EqualTo(-0.201).Within(0.0001))
        p.Close()
    End Sub

    ' An hour block whose records start with the hour marker &H80,&H01 ends the walk; a block
    ' not starting with &H80 ends the hour-block chain (HourChart counts the blocks before it).
    <Test>
    Public Sub EmptyHourBlocksEndTheWalk()
        Dim d = Hours(&H40, 6, 120)
        Assert.That(ChartData.Records(d, "A").Rows.Count, [Is].EqualTo(240))
        Dim blk = ChartData.HourBlocks(d)
        Assert.That(blk.Count, [Is].EqualTo(2))
        d(blk(0) + 32) = &H80 : d(blk(0) + 33) = 1
        Dim r = ChartData.Records(d, "A")
        Assert.That(r.Rows.Count, [Is].EqualTo(120))
        Assert.That(r.Note, Does.Contain("Immediate hour block 2"))
        d(blk(1)) = 0
        Dim h As New HourChart
        h.evload(d, d.Length - 1, "A", 0)
        Assert.That(h.Page.Strips(0)(0).Y, [Is].EqualTo({0.01}).Within(0.0001))
        h.Close()
    End Sub
    ' The index and the system log: File > Print and File > Print Setup (printer
    ' dialog answered) reach them through Tag and a Text change; with the PDF printer each page
    ' goes to its file; Print Preview shows one page.
    <Runtime.InteropServices.DllImport("libc")>
    Shared Function unlink(ByVal path As String) As Integer
    End Function

    ''' <summary>Mono hands the printer the name as it is, backslash included: the page file stands
    ''' beside the working folder, found and removed here past MONO_IOMAP.</summary>
    Shared Function Printed(ByVal fn As String) As Boolean
        Return IO.Directory.GetFiles(IO.Path.GetDirectoryName(TestSupport.WorkDir)).Contains(fn) AndAlso unlink(fn) = 0
    End Function

    <Test>
    Public Sub FileMenuPrintsIndexAndSystemLog()
        Dim m = TestSupport.Main
        m.CloseAllToolStripMenuItem.PerformClick()
        Util1.LoggerID = "V9000 test      1234 "
        Util1.StatData = New Byte(63) {}
        Util1.VibFilePath = TestSupport.WorkDir
        Util1.PrName = "PDF"
        m.Activate()
        For Each f As Form In {Vib9000.My.MyProject.Forms.SysLog, Vib9000.My.MyProject.Forms.index}
            f.Show()
            f.Activate()
            TestSupport.FocusMain()
            Assert.That(m.ActiveMdiChild, [Is].SameAs(f))
            Dim fn = Util1.VibFilePath & "\testPDF " & If(TypeOf f Is index, "Index1", "Syslog1") & ".pdf"
            m.PrintToolStripMenuItem.PerformClick()
            Assert.That(Printed(fn), fn)
            Util1.PrName = ""
            m.PrintSetupToolStripMenuItem.PerformClick()
            Assert.That(Util1.PrName, [Is].EqualTo("PDF"))
            Assert.That(Printed(fn), fn)
            PreviewPages.Clear()
            m.PrintPreviewToolStripMenuItem.PerformClick()
            Assert.That(PreviewPages, [Is].EqualTo({1}))
            f.Close()
        Next
    End Sub
End Class
