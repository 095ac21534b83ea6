Imports System.Drawing.Printing

''' <summary>
''' The hourly values of a VDV / histogram event (&amp;H40): each hour block's 1 hour VDV of X, Y
''' and Z (bars) and the cumulative VDV (line), read from the hour blocks as ExportEvent reads
''' them (ChartData.HourBlocks: the chain ends at &amp;H7FFFFFFF or at a block not starting with
''' &amp;H80).
''' </summary>
Public Class HourChart
    Dim Evdata() As Byte
    Dim Evchan As String = "A"
    Dim Evmode As Integer
    Friend Page As New ChartPage

    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child after its window exists leaves a stray top-level
        ' window behind (X11 BadMatch), so the parent is set before the window is created too.
        MdiParent = vib9000Parent
    End Sub

    Private Sub HourChart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Public Sub evload(ByVal evdata, ByVal totincount, ByVal evchan, ByVal evmode)
        Me.Evdata = CopyEvent(evdata, totincount)
        Me.Evchan = evchan
        Me.Evmode = evmode
        Text = "Event " & EventNumber(Me.Evdata) & " Channel " & Me.Evchan & " Hour Data"
        BuildPage()
        PictureBox1.Invalidate()
    End Sub

    Private Sub BuildPage()
        Dim d() As Byte = Evdata
        Dim u As Integer = d(12) And b0123
        Page = New ChartPage With {.XLabel = "hour block"}
        Page.Lines.AddRange(EventLines(d, Evchan, "Hour Data"))
        Page.Lines.Add("Event VDV  X " & Eformat(evalue(d(51), d(50), b3)) & "  Y " & Eformat(evalue(d(53), d(52), b3)) & "  Z " & Eformat(evalue(d(55), d(54), b3)) & EUnits("", b3))
        Dim names() As String = {"X", "Y", "Z"}
        Dim colors() As Color = {Color.Blue, Color.Green, Color.Red}
        Dim bars(2), cum(2) As ChartTrace
        Dim pow(2) As Double
        For a = 0 To 2
            bars(a) = New ChartTrace With {.Name = "1 hour", .Style = 1, .Color = colors(a)}
            cum(a) = New ChartTrace With {.Name = "cumulative", .Style = 0, .Color = Color.Black}
        Next
        Dim blocks As List(Of Integer) = HourBlocks(d)
        Dim hl As String = ""
        For n = 0 To blocks.Count - 1
            Dim b As Integer = blocks(n)
            If n < 3 Then hl &= Edate(d(b + 21), d(b + 22), d(b + 23)) & " " & Etime(d(b + 14), d(b + 15), 0) & "  "
            For a = 0 To 2
                bars(a).X.Add(n + 1)
                bars(a).Y.Add(evalue(d(b + 9 + 2 * a), d(b + 8 + 2 * a), CByte(u)))
                pow(a) = EVDVPow(pow(a), d(b + 9 + 2 * a), d(b + 8 + 2 * a))
                cum(a).X.Add(n + 1)
                cum(a).Y.Add(EVDVRoot(pow(a)))
            Next
        Next
        Page.Lines.Add(blocks.Count & " hour blocks  " & hl)
        For a = 0 To 2
            Page.Strips.Add(New List(Of ChartTrace) From {bars(a), cum(a)})
            Page.StripNames.Add(names(a) & EUnits("", CByte(u)))
        Next
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawPage(e.Graphics, PictureBox1.ClientRectangle, Page)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        PictureBox1.Invalidate()
    End Sub

    Private Sub HourChart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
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
        Dim fn As String = SendToPdf(Document(), EventNumber(Evdata), "Hour", Evchan)
        If fn <> "" And Evmode = 0 Then MsgBox("File written: " & fn)
    End Sub
End Class
