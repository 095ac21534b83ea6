Imports System.Drawing.Printing

''' <summary>One trace of a chart strip. Style 0 = line, 1 = bars from zero, 2 = points.</summary>
Public Class ChartTrace
    Public Name As String = ""
    Public X As New List(Of Double)
    Public Y As New List(Of Double)
    Public Style As Integer = 0
    Public Color As Color = Color.Black
End Class

''' <summary>What a chart window shows and prints: heading lines and strips of traces.</summary>
Public Class ChartPage
    Public Lines As New List(Of String)
    Public Strips As New List(Of List(Of ChartTrace))
    Public StripNames As New List(Of String)
    Public XLabel As String = ""
    Public LogX As Boolean = False
End Class

''' <summary>
''' The drawing routine the chart windows share for screen and paper (System.Drawing, as
''' index.pd_PrintPage draws), and their print, preview, printer-setup and PDF paths.
''' </summary>
Module ChartDraw

    Public Sub DrawPage(ByVal g As Graphics, ByVal r As Rectangle, ByVal p As ChartPage)
        Dim font10 As New Font(graphFontType, graphFontSize10)
        Dim font8 As New Font(graphFontType, 8)
        Dim y As Single = r.Top
        For Each l In p.Lines
            g.DrawString(l, font10, Brushes.Black, r.Left, y)
            y += font10.GetHeight(g) + 2
        Next
        If p.Strips.Count = 0 Then Exit Sub
        ' x range over every trace
        Dim xmin As Double = Double.MaxValue, xmax As Double = Double.MinValue
        For Each s In p.Strips
            For Each t In s
                For Each v In t.X
                    Dim xv As Double = If(p.LogX, Math.Log10(Math.Max(v, 0.1)), v)
                    xmin = Math.Min(xmin, xv)
                    xmax = Math.Max(xmax, xv)
                Next
            Next
        Next
        If p.LogX Then
            xmin = Math.Min(0, Math.Floor(xmin))
            xmax = Math.Max(2, Math.Ceiling(xmax))
        End If
        If xmin > xmax Then xmin = 0 : xmax = 1
        If xmax = xmin Then xmax = xmin + 1
        ' bars and points keep clear of the frame
        If Not p.LogX AndAlso p.Strips.Exists(Function(s) s.Exists(Function(t) t.Style <> 0)) Then
            Dim pad As Double = (xmax - xmin) * 0.03
            xmin -= pad : xmax += pad
        End If
        Dim lab As Single = 110
        Dim bottom As Single = r.Bottom - 2 * font8.GetHeight(g) - 4
        Dim sh As Single = (bottom - y - 4) / p.Strips.Count
        For si = 0 To p.Strips.Count - 1
            Dim box As New RectangleF(r.Left + lab, y + 4 + si * sh, r.Width - lab - 10, sh - 6)
            Dim ymax As Double = 0
            Dim neg As Boolean = False
            For Each t In p.Strips(si)
                For Each v In t.Y
                    ymax = Math.Max(ymax, Math.Abs(v))
                    If v < 0 Then neg = True
                Next
            Next
            If ymax = 0 Then ymax = 1
            ymax *= 1.05
            Dim ymin As Double = If(neg, -ymax, 0)
            g.DrawRectangle(Pens.Gray, box.X, box.Y, box.Width, box.Height)
            Dim zy As Single = CSng(box.Bottom - (0 - ymin) / (ymax - ymin) * box.Height)
            g.DrawLine(Pens.LightGray, box.Left, zy, box.Right, zy)
            g.DrawString(p.StripNames(si), font8, Brushes.Black, r.Left, box.Y)
            g.DrawString(Eformat(ymax / 1.05), font8, Brushes.Black, r.Left, box.Y + font8.GetHeight(g) + 1)
            Dim ty As Single = box.Y + 2 * font8.GetHeight(g) + 2
            For Each t In p.Strips(si)
                If p.Strips(si).Count > 1 Then
                    Using b As New SolidBrush(t.Color)
                        g.DrawString(t.Name, font8, b, r.Left, ty)
                    End Using
                    ty += font8.GetHeight(g) + 1
                End If
                Dim pts As New List(Of PointF)
                For k = 0 To t.X.Count - 1
                    Dim xv As Double = If(p.LogX, Math.Log10(Math.Max(t.X(k), 0.1)), t.X(k))
                    Dim px As Single = CSng(box.Left + (xv - xmin) / (xmax - xmin) * box.Width)
                    Dim py As Single = CSng(box.Bottom - (t.Y(k) - ymin) / (ymax - ymin) * box.Height)
                    pts.Add(New PointF(px, py))
                Next
                Using pen As New Pen(t.Color)
                    Select Case t.Style
                        Case 0
                            If pts.Count > 1 Then g.DrawLines(pen, pts.ToArray())
                        Case 1
                            For Each pt In pts
                                g.DrawLine(pen, pt.X, zy, pt.X, pt.Y)
                            Next
                        Case Else
                            For Each pt In pts
                                g.DrawRectangle(pen, pt.X - 1, pt.Y - 1, 2, 2)
                            Next
                    End Select
                End Using
            Next
        Next
        ' x axis: five ticks, or decades on a log axis
        Dim ax As Single = r.Left + lab
        Dim aw As Single = r.Width - lab - 10
        Dim n As Integer = If(p.LogX, CInt(xmax - xmin), 5)
        For k = 0 To n
            Dim xv As Double = xmin + k * (xmax - xmin) / n
            Dim txt As String = If(p.LogX, CStr(10 ^ xv), Eformat(Math.Abs(xv)))
            If xv < 0 And Not p.LogX Then txt = "-" & txt
            g.DrawString(txt, font8, Brushes.Black, ax + k * aw / n - 10, bottom)
        Next
        g.DrawString(p.XLabel, font8, Brushes.Black, ax + aw / 2 - 30, bottom + font8.GetHeight(g))
    End Sub

    ''' <summary>Draws the page on a printed or previewed page, inside its margins.</summary>
    Public Sub PrintPage(ByVal p As ChartPage, ByVal ev As PrintPageEventArgs)
        DrawPage(ev.Graphics, ev.MarginBounds, p)
        ev.HasMorePages = False
    End Sub

    ''' <summary>A portrait page (Mono's preview draws landscape pages as portrait ones).</summary>
    Public Function NewDocument(ByVal handler As PrintPageEventHandler) As PrintDocument
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, handler
        Return pd
    End Function

    Public Sub Preview(ByVal dlg As PrintPreviewDialog, ByVal pd As PrintDocument)
        dlg.WindowState = FormWindowState.Normal
        dlg.StartPosition = FormStartPosition.CenterScreen
        dlg.ClientSize = New System.Drawing.Size(1000, 800)
        dlg.Document = pd
        dlg.ShowDialog()
    End Sub

    ''' <summary>Prints to the printer the user chose (PrName).</summary>
    Public Sub SendToPrinter(ByVal pd As PrintDocument)
        pd.PrinterSettings.PrinterName = PrName
        pd.Print()
    End Sub

    ''' <summary>
    ''' The parent's File menu asks a chart through its Tag and a Text change, as for index: Print,
    ''' Setup, Preview or PDF. The Tag is reset first, so a later text change does not repeat the job.
    ''' </summary>
    Public Sub AnswerTag(ByVal f As Form, ByVal print As Action, ByVal setup As Action, ByVal preview As Action, ByVal pdf As Action)
        Select Case f.Tag
            Case "Print"
                f.Tag = "I"
                print()
            Case "Setup"
                f.Tag = "S"
                setup()
            Case "Preview"
                f.Tag = "I"
                preview()
            Case "PDF"
                f.Tag = "I"
                pdf()
        End Select
    End Sub

    ''' <summary>Print Setup: picks the printer kept in PrName.</summary>
    Public Sub PrintSet(ByVal dlg As PrintDialog)
        dlg.PrinterSettings.PrinterName = PrName
        If dlg.ShowDialog() = DialogResult.OK Then
            PrName = dlg.PrinterSettings.PrinterName
        End If
    End Sub

    ''' <summary>
    ''' Prints to the first printer whose name holds "PDF", into PrintPDFPrefix (VibFilePath &amp; "\"
    ''' when empty) &amp; "ev&lt;number&gt; &lt;chart&gt; &lt;channel&gt;.pdf". Returns the file name,
    ''' or "" when no such printer is installed.
    ''' </summary>
    Public Function SendToPdf(ByVal pd As PrintDocument, ByVal evno As Integer, ByVal chartname As String, ByVal ch As String) As String
        Dim pdfprinter As String = ""
        For Each pn As String In PrinterSettings.InstalledPrinters
            If InStr(pn, "PDF") <> 0 Then
                pdfprinter = pn
                Exit For
            End If
        Next
        If pdfprinter = "" Then
            MsgBox("No PDF printer installed")
            Return ""
        End If
        Dim prefix As String = PrintPDFPrefix
        If prefix = "" Then prefix = VibFilePath & "\"
        Dim fn As String = prefix & "ev" & evno & " " & chartname & " " & ch & ".pdf"
        ' The folder separator of the running system, so "\" also works outside Windows.
        fn = fn.Replace("\"c, IO.Path.DirectorySeparatorChar)
        pd.PrinterSettings.PrinterName = pdfprinter
        pd.PrinterSettings.PrintFileName = fn
        pd.PrinterSettings.PrintToFile = True
        pd.Print()
        Return fn
    End Function
    ''' <summary>Heading lines: event number, channel, type, start, location.</summary>
    Public Function EventLines(ByVal d() As Byte, ByVal ch As String, ByVal what As String) As List(Of String)
        Dim l As New List(Of String)
        l.Add(what & " - Event " & d(2) + 256 * d(3) & "  Channel " & ch & "  " & Etype(d(6)) & "  Serial " & d(4) + 256 * d(5))
        Dim loc As String = ""
        If d(64) <> 255 Then
            For k = 64 To 79
                loc &= Chr(d(k))
            Next
        End If
        l.Add("Start " & Edate(d(16), d(17), d(18)) & "  " & Etime(d(19), d(20), d(21)) & "   Location " & loc)
        Return l
    End Function

    Public Function EventNumber(ByVal d() As Byte) As Integer
        Return d(2) + 256 * d(3)
    End Function

    ''' <summary>Copies bytes 0 to totincount of the caller's event (as eventheader.evload does).</summary>
    Public Function CopyEvent(ByVal evdata, ByVal totincount) As Byte()
        Dim d(totincount) As Byte
        For i = 0 To totincount
            d(i) = evdata(i)
        Next
        Return d
    End Function
End Module
