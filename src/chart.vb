Imports System.Drawing.Printing

''' <summary>
''' The event's waveform window for one channel: L, V, T (and air overpressure when the event has
''' it) against time, decoded by ChartData.Records as ExportEvent decodes the records, with the
''' resultant maximum the caller computed (EvResCalc). Interval events (contour, continuous, VDV)
''' show their records against hours from the start.
''' </summary>
Public Class chart
    Dim Evdata() As Byte
    Dim Evchan As String = "A"
    Dim Evmode As Integer
    Dim Resmax As Integer
    Dim Kshow As Integer = 0
    Friend Recs As EvRecords
    Friend Page As New ChartPage

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind (X11 BadMatch), so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub

    Private Sub chart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    ''' <summary>Which traces show: 0 all, 1 L, 2 V, 3 T.</summary>
    Public Sub kbut(ByVal k)
        Kshow = k
        If Evdata IsNot Nothing Then BuildPage()
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>evmode 0: from the event window; 1: from Multi's batch (no message boxes).</summary>
    Public Sub evload(ByVal evdata, ByVal resmax, ByVal totincount, ByVal evchan, ByVal evmode)
        Me.Evdata = CopyEvent(evdata, totincount)
        Me.Resmax = resmax
        Me.Evchan = evchan
        Me.Evmode = evmode
        Recs = Records(Me.Evdata, Me.Evchan)
        Text = "Event " & EventNumber(Me.Evdata) & " Channel " & Me.Evchan
        BuildPage()
        PictureBox1.Invalidate()
    End Sub

    Private Sub BuildPage()
        Dim d() As Byte = Evdata
        Dim unitcode As Integer = If(Evchan = "B", d(12) And b4567, d(12) And b0123)
        Page = New ChartPage
        Page.Lines.AddRange(EventLines(d, Evchan, "Waveform"))
        Page.Lines.Add("Units" & Recs.Units & "   Resultant max " & Eformat(evalue(0, Resmax, CByte(unitcode))) & EUnits("", CByte(unitcode)) & "   " & Recs.Rows.Count & " records " & Recs.Note)
        Dim hours As Boolean = Recs.Interval >= 1
        Page.XLabel = If(hours, "hours from start", "seconds")
        Dim colors() As Color = {Color.Blue, Color.Green, Color.Red, Color.Black}
        For a = 0 To Recs.Names.Length - 1
            If Kshow <> 0 And Kshow <> a + 1 Then Continue For
            Dim t As New ChartTrace With {.Name = Recs.Names(a), .Color = colors(a)}
            For k = 0 To Recs.Rows.Count - 1
                t.X.Add(If(hours, k * Recs.Interval / 3600, k * Recs.Interval))
                t.Y.Add(Recs.Rows(k)(a))
            Next
            Page.Strips.Add(New List(Of ChartTrace) From {t})
            Page.StripNames.Add(Recs.Names(a) & If(a = 3, " Pa", Recs.Units))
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

    ''' <summary>The parent's File menu asks through Tag and a Text change, as for index.</summary>
    Private Sub chart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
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
        Dim fn As String = SendToPdf(Document(), EventNumber(Evdata), "Waveform", Evchan)
        If fn <> "" And Evmode = 0 Then MsgBox("File written: " & fn)
    End Sub
End Class
