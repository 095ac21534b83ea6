Imports System.Drawing.Printing

''' <summary>
''' The interval peaks of a contour / continuous event against time: each record of the &amp;H30
''' and &amp;H20 layouts (channel B words of &amp;HA0 events for "B") and, for VDV events, the
''' contour kept after the VDV records of each hour block. Decoded by ChartData.HourRecords as
''' ExportEvent walks them.
''' </summary>
Public Class PeakChart
    Dim Evdata() As Byte
    Dim Evchan As String = "A"
    Dim Evmode As Integer
    Friend Recs As EvRecords
    Friend Page As New ChartPage

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind (X11 BadMatch), so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub

    Private Sub PeakChart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Public Sub evload(ByVal evdata, ByVal totincount, ByVal evchan, ByVal evmode)
        Me.Evdata = CopyEvent(evdata, totincount)
        Me.Evchan = evchan
        Me.Evmode = evmode
        Dim d() As Byte = Me.Evdata
        If (d(6) And b6) = b6 Then
            Recs = HourRecords(d, Me.Evchan, 3)
        ElseIf (d(6) And b45) = b45 Then
            Recs = HourRecords(d, Me.Evchan, 0)
        Else
            Recs = HourRecords(d, Me.Evchan, 1)
        End If
        Text = "Event " & EventNumber(d) & " Channel " & Me.Evchan & " Peak Max."
        BuildPage()
        PictureBox1.Invalidate()
    End Sub

    Private Sub BuildPage()
        Page = New ChartPage With {.XLabel = "hours from start"}
        Page.Lines.AddRange(EventLines(Evdata, Evchan, "Peak Max."))
        Page.Lines.Add("Units" & Recs.Units & "   interval " & Recs.Interval & " s   " & Recs.Rows.Count & " records " & Recs.Note)
        Dim colors() As Color = {Color.Blue, Color.Green, Color.Red}
        Dim ml As String = "Maximum"
        For a = 0 To 2
            Dim t As New ChartTrace With {.Name = Recs.Names(a), .Style = 1, .Color = colors(a)}
            Dim mk As Integer = -1
            For k = 0 To Recs.Rows.Count - 1
                t.X.Add(k * Recs.Interval / 3600)
                t.Y.Add(Recs.Rows(k)(a))
                If mk < 0 OrElse Math.Abs(Recs.Rows(k)(a)) > Math.Abs(Recs.Rows(mk)(a)) Then mk = k
            Next
            If mk >= 0 Then ml &= "  " & Recs.Names(a) & " " & Eformat(Math.Abs(Recs.Rows(mk)(a))) & " at " & Format(mk * Recs.Interval / 3600, "0.00") & " h"
            Page.Strips.Add(New List(Of ChartTrace) From {t})
            Page.StripNames.Add(Recs.Names(a) & Recs.Units)
        Next
        Page.Lines.Add(ml)
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawPage(e.Graphics, PictureBox1.ClientRectangle, Page)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        PictureBox1.Invalidate()
    End Sub

    Private Sub PeakChart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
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
        Dim fn As String = SendToPdf(Document(), EventNumber(Evdata), "Peak", Evchan)
        If fn <> "" And Evmode = 0 Then MsgBox("File written: " & fn)
    End Sub
End Class
