''' <summary>
''' Decodes an event's records for the chart windows (chart, FreqChart, PeakChart, HourChart),
''' walking the data exactly as eventheader.ExportEvent and EvResCalc do: the same record sizes,
''' end markers (&amp;H80,&amp;H02 in waveforms, &amp;H80,&amp;H01 in hour blocks), channel B
''' words, unit scaling and hour-block chain. d is the whole event, header at bytes 0 to 255.
''' </summary>
Public Class EvRecords
    Public Names() As String
    Public Units As String = ""
    Public Interval As Double = 0.001   'seconds between records
    Public Rows As New List(Of Double())
    Public Note As String = ""          'why the walk stopped early, if it did
End Class

Module ChartData

    ''' <summary>Big-endian signed word, as ExportEvent reads a sample.</summary>
    Public Function EWord(ByVal d() As Byte, ByVal i As Integer) As Integer
        Return (&H8000 + 256 * d(i) + d(i + 1)) Mod &H10000 - &H8000
    End Function

    Private Function BcdVal(ByVal b As Byte) As Integer
        Return CInt(Val(Hex(b)))
    End Function

    ''' <summary>The records of one channel ("A" or "B"), chosen by the event type as ExportEvent does.</summary>
    Public Function Records(ByVal d() As Byte, ByVal ch As String) As EvRecords
        Dim t As Integer = d(6) And b4567
        If (t = b4 Or t = b47 Or t = b457) And (d(6) And b4) = b4 Then Return Waveform(d, ch)
        If (d(6) And b45) = b45 Then Return HourRecords(d, ch, 0)
        If (d(6) And b456) = b5 Then Return HourRecords(d, ch, 1)
        If (d(6) And b6) = b6 Then
            ' VDV events keep a contour (channel B) after the VDV records of each hour block.
            If ch = "B" And (d(6) And b5) = b5 Then Return HourRecords(d, ch, 3)
            Return HourRecords(d, ch, 2)
        End If
        Return New EvRecords With {.Names = {"L", "V", "T"}, .Note = "No records for type " & Hex(d(6))}
    End Function

    ''' <summary>Waveform records: A (L,V,T), B for &amp;H90/&amp;HB0, air overpressure, counter.</summary>
    Public Function Waveform(ByVal d() As Byte, ByVal ch As String) As EvRecords
        Dim r As New EvRecords
        Dim t As Integer = d(6) And b4567
        Dim two As Boolean = (t = b47 Or t = b457)
        Dim aop As Boolean = (d(6) And b2) = b2
        r.Names = If(aop, New String() {"L", "V", "T", "Air OP"}, New String() {"L", "V", "T"})
        Dim unitcode As Integer = If(ch = "B", d(12) And b4567, d(12) And b0123)
        r.Units = EUnits("", CByte(unitcode))
        Dim V As Single = evalue(0, 1, unitcode)
        Dim num_chan As Integer = CInt(EChanCount(d(6)))
        Dim recs As Integer = CInt((d(32) + 256 * d(33) - 1) * &H100 / (num_chan * 2))
        Dim i As Integer = 256
        For samp = 0 To recs - 1
            If i + 1 < d.Length AndAlso (d(i) = &H80 And d(i + 1) = 2) Then
                r.Note = "End marker at record " & samp
                Exit For
            End If
            If i + 6 * If(two, 2, 1) + If(aop, 2, 0) + If((d(6) And b3) = b3, 2, 0) > d.Length Then
                r.Note = "Data ends at record " & samp
                Exit For
            End If
            Dim row(r.Names.Length - 1) As Double
            Dim a As Integer = i
            If ch = "B" And two Then a = i + 6
            For k = 0 To 2
                row(k) = EWord(d, a + 2 * k) * V
            Next
            i += 6
            If two Then i += 6
            If aop Then
                row(3) = EWord(d, i) * 0.1
                i += 2
            End If
            If (d(6) And b3) = b3 Then i += 2
            r.Rows.Add(row)
        Next
        Return r
    End Function

    ''' <summary>
    ''' Offsets of the hour blocks (Event_block(1..) of ExportEvent), found by walking the chain of
    ''' absolute addresses from header byte 28 until &amp;H7FFFFFFF, an offset past the data, or a
    ''' block not starting with &amp;H80.
    ''' </summary>
    Public Function HourBlocks(ByVal d() As Byte) As List(Of Integer)
        Dim blocks As New List(Of Integer)
        Dim start As Long = EAddr(d, 24)
        Dim a As Long = EAddr(d, 28)
        While a <> &H7FFFFFFF
            a -= start
            If a < 0 Or a > d.Length - 32 Then Exit While
            If d(a) <> &H80 Then Exit While
            blocks.Add(CInt(a))
            a = EAddr(d, a + 28)
        End While
        Return blocks
    End Function

    ''' <summary>
    ''' Interval records in hour blocks. kind 0: continuous (&amp;H30), 1: contour (&amp;H20,
    ''' channel B words after A's for &amp;HA0), 2: VDV (30 s records, 0.001 per count),
    ''' 3: the contour that follows the VDV records of each hour block.
    ''' </summary>
    Public Function HourRecords(ByVal d() As Byte, ByVal ch As String, ByVal kind As Integer) As EvRecords
        Dim r As New EvRecords
        Dim blocks As List(Of Integer) = HourBlocks(d)
        blocks.Insert(0, &HE0)
        Dim counter As Boolean = (d(6) And b3) = b3
        Dim two As Boolean = (kind = 1 And (d(6) And b4567) = b57)
        Dim unitcode As Integer = If(kind = 3 Or (two And ch = "B"), d(12) And b4567, d(12) And b0123)
        Dim V As Double = evalue(0, 1, unitcode)
        r.Interval = d(13)
        If kind = 2 Then
            V = 0.001
            r.Interval = 30
            r.Names = {"X", "Y", "Z"}
            r.Units = EUnits("", b3)
        Else
            r.Names = {"L", "V", "T"}
            r.Units = EUnits("", CByte(unitcode))
        End If
        If r.Interval <= 0 Then
            r.Note = "No sample interval"
            Return r
        End If
        Dim hour As Integer = BcdVal(d(19))
        Dim last As Integer
        If BcdVal(d(16)) = BcdVal(d(36)) Then
            last = BcdVal(d(39))
        ElseIf kind >= 2 Then
            last = BcdVal(d(39)) + 24
        Else
            last = 24
        End If
        Dim endsec As Integer = 60 * BcdVal(d(40)) + BcdVal(d(41))
        Dim hb As Integer = 0
        Do
            Dim diff As Integer = 0
            If hour = BcdVal(d(19)) Then diff = 60 * BcdVal(d(20)) + BcdVal(d(21))
            Dim recs As Integer
            If hour = last Then
                diff = endsec - diff
                If diff <= 0 Then Exit Do
                If kind = 2 Then recs = CInt(diff / 30 - 1) Else recs = CInt(Int(diff / d(13)))
            Else
                diff = 3600 - diff
                If kind = 2 Then recs = CInt(diff / 30) Else recs = CInt(Int(diff / d(13)))
            End If
            hour += 1
            If kind <= 1 And hour = last And endsec < d(13) Then recs -= 1
            If hb >= blocks.Count Then
                r.Note = "No hour block for hour " & hb + 1
                Exit Do
            End If
            Dim x As Integer = &H20 + blocks(hb)
            If kind = 3 Then x += If(counter, 960, 720)
            hb += 1
            If recs <= 0 Then Exit Do
            If x + 1 >= d.Length OrElse (d(x) = &H80 And d(x + 1) = 1) Then
                r.Note = "Immediate hour block " & hb
                Exit Do
            End If
            For j = 1 To recs
                If x + If(two, 11, 5) >= d.Length Then
                    r.Note = "Data ends in hour block " & hb
                    Exit Do
                End If
                If d(x) = &H80 And d(x + 1) = 1 Then
                    If kind = 3 And j = recs Then
                        ' The contour's last record repeats the one before, as ExportEvent does.
                        x -= If(counter, 8, 6)
                    Else
                        r.Note = "Unexpected hour block " & hb & " at record " & j
                        Exit Do
                    End If
                End If
                Dim row(2) As Double
                Dim a As Integer = x
                If two And ch = "B" Then a = x + 6
                For k = 0 To 2
                    row(k) = EWord(d, a + 2 * k) * V
                Next
                x += 6
                If two Then x += 6
                If counter Then x += 2
                r.Rows.Add(row)
            Next
        Loop While hour <= last
        Return r
    End Function
End Module
