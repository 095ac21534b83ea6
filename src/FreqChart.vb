Imports System.Drawing.Printing

''' <summary>
''' Each axis's peaks against their frequency, one point per half-cycle of the waveform. Source:
''' the waveform's half-cycles (ChartData.Waveform records), because the header's per-axis
''' frequency beside it (efreq: 500 / count, the event window's Frequency column) is itself a
''' half-cycle length at 1000 samples a second; here each half-cycle between zero crossings gives
''' its peak |value| at 1 / (2 * samples * interval) Hz. The header's per-axis PPV and frequency are
''' listed above the strips for comparison.
''' </summary>
Public Class FreqChart
    Dim Evdata() As Byte
    Dim Evchan As String = "A"
    Dim Evmode As Integer
    Dim Kshow As Integer = 0
    Friend Recs As EvRecords
    Friend Page As New ChartPage

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind (X11 BadMatch), so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub

    Private Sub FreqChart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    ''' <summary>Which axes show: 0 all, 1 L, 2 V, 3 T.</summary>
    Public Sub kbut(ByVal k)
        Kshow = k
        If Evdata IsNot Nothing Then BuildPage()
        PictureBox1.Invalidate()
    End Sub

    Public Sub evload(ByVal evdata, ByVal totincount, ByVal evchan, ByVal evmode)
        Me.Evdata = CopyEvent(evdata, totincount)
        Me.Evchan = evchan
        Me.Evmode = evmode
        Recs = Waveform(Me.Evdata, Me.Evchan)
        Text = "Event " & EventNumber(Me.Evdata) & " Channel " & Me.Evchan & " Frequency"
        BuildPage()
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>Peak and frequency of every half-cycle of one axis (column a of the records).</summary>
    Friend Shared Function HalfCycles(ByVal r As EvRecords, ByVal a As Integer) As ChartTrace
        Dim t As New ChartTrace With {.Name = r.Names(a), .Style = 2}
        Dim n As Integer = 0
        Dim peak As Double = 0
        Dim sign As Integer = 0
        For k = 0 To r.Rows.Count
            Dim v As Double = If(k < r.Rows.Count, r.Rows(k)(a), 0)
            Dim s As Integer = Math.Sign(v)
            If k = r.Rows.Count Or (s <> 0 And sign <> 0 And s <> sign) Then
                If peak > 0 Then
                    t.X.Add(1 / (2 * n * r.Interval))
                    t.Y.Add(peak)
                End If
                n = 0
                peak = 0
            End If
            If s <> 0 Then sign = s
            n += 1
            peak = Math.Max(peak, Math.Abs(v))
        Next
        Return t
    End Function

    Private Sub BuildPage()
        Dim d() As Byte = Evdata
        Page = New ChartPage With {.LogX = True, .XLabel = "frequency Hz"}
        Page.Lines.AddRange(EventLines(d, Evchan, "Frequency"))
        ' Header axis blocks: channel A from byte 128, channel B from 152, 8 bytes an axis.
        Dim hk As Integer = If(Evchan = "B", 152, 128)
        Dim hl As String = "Header"
        For a = 0 To 2
            hl &= "  " & Recs.Names(a) & " " & Eformat(evalue(d(hk), d(hk + 1), b0)) & " at " & Eformatfreq(efreq(d(hk + 2), d(hk + 3))) & " Hz"
            hk += 8
        Next
        Page.Lines.Add(hl)
        Page.Lines.Add("Units" & Recs.Units & "   " & Recs.Rows.Count & " records " & Recs.Note)
        Dim colors() As Color = {Color.Blue, Color.Green, Color.Red}
        For a = 0 To 2
            If Kshow <> 0 And Kshow <> a + 1 Then Continue For
            Dim t As ChartTrace = HalfCycles(Recs, a)
            t.Color = colors(a)
            Page.Strips.Add(New List(Of ChartTrace) From {t})
            Page.StripNames.Add(Recs.Names(a) & Recs.Units)
        Next
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawPage(e.Graphics, PictureBox1.ClientRectangle, Page)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        PictureBox1.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click
        kbut(CInt(Mid(sender.Name, 7)) - 1)
    End Sub

    Private Sub FreqChart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        AnswerTag(Me, AddressOf printout, Sub() PrintSet(PrintDialog1), AddressOf printpreview, AddressOf printpdf)
    End Sub

    Friend Function Document() As PrintDocument
        Return NewDocument(Sub(s, ev) PrintPage(Page, ev))
    End Function

    Public Sub printpreview()
        Preview(PrintPreviewDialog1, Document())
    End Sub

    Public Sub printout()
        SendToPrinter(Document())
    End Sub

    Public Sub printpdf()
        Dim fn As String = SendToPdf(Document(), EventNumber(Evdata), "Frequency", Evchan)
        If fn <> "" And Evmode = 0 Then MsgBox("File written: " & fn)
    End Sub
End Class
