' Displays and exports one recorded event held as a byte array. evload copies the event bytes into
' Eventdata and sets the button captions from flag bits in byte 6. For some event types it also
' calls EvResCalc, which walks the sample records after the 256-byte header, finds the largest
' vector resultant of each channel and adds it to the grids. Button1 hands those peaks, ResAmax
' and ResBmax, to chart windows; if EvResCalc has not run, they keep their earlier values, which
' are zero on a new form. The save buttons write Eventdata as raw bytes or as comma-separated
' text, and gpsdisplay fills a grid with a position read from EvHeadData.
Partial Public Class eventheader
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to the lastindex given to evload, which is the highest index of Eventdata rather than
    ''' its length, and passed on to each chart window.
    ''' </summary>
    Public TotInCount As Integer
    ''' <summary>
    ''' Peak resultants of channel A and channel B found by EvResCalc; the scan resets both to zero
    ''' before it starts.
    ''' </summary>
    Dim ResAmax, ResBmax As Integer
    ''' <summary>
    ''' Prefix of the chart window titles set in Button1_Click.
    ''' </summary>
    Dim ehtext As String

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents DataGridView5 As System.Windows.Forms.DataGridView

    Public Sub gpsdisplay()
        ' Copies EvHeadData(193) to EvHeadData(255) into GPSData(1) to GPSData(63); ReDim Preserve
        ' grows the array by one each pass and keeps the earlier values, and index 0 is not
        ' written here.
        For exloop As Integer = 1 To 63
            ReDim Preserve GPSData(exloop)
            GPSData(exloop) = EvHeadData(192 + exloop)
        Next exloop
        Dim A1 As String = "", A2 As String = ""
        Dim item() As String = {A1, A2}
        DataGridView5.Visible = True
        DataGridView5.ColumnCount = 2
        A1 = "Latitude"
        ' The lat and ns fields are joined before eLAT formats them; longitude below does the same
        ' with long, we and eLONG.
        A2 = eGPS("lat") & eGPS("ns")
        A2 = eLAT(A2)
        item = {A1, A2}
        DataGridView5.Rows.Add(item)
        DataGridView5.Update()
        A1 = "Longitude"
        A2 = eGPS("long") & eGPS("we")
        A2 = eLONG(A2)
        item = {A1, A2}
        DataGridView5.Rows.Add(item)
        DataGridView5.Update()
    End Sub


    Public Sub evload(evdata, lastindex)
        ' ReDim with lastindex gives lastindex+1 elements, so indices 0 to lastindex are all
        ' copied.
        ReDim Eventdata(lastindex)
        For i = 0 To lastindex
            Eventdata(i) = evdata(i)
        Next

        TotInCount = lastindex
        Label1.Text = " "
        Label2.Text = " "

        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True

        ' A test of the form (Eventdata(6) And m) = m holds only when every bit of m is set in
        ' byte 6; b6 gives Hour Data, and otherwise the caption depends on the b4, b5 and b7 bits.
        If (Eventdata(6) And b6) = b6 Then
            Button4.Text = "Hour Data"
            If (Eventdata(6) And b57) = b57 Then
                Button6.Visible = True
            End If
        Else
            ' Frequency is chosen when the b45 bits of byte 6 equal b4 or all b457 bits are set;
            ' any other combination gives Peak Max.
            If (Eventdata(6) And b45) = b4 Or (Eventdata(6) And b457) = b457 Then
                Button4.Text = "Frequency"
            Else
                Button4.Text = "Peak Max."
            End If
        End If
        Button4.Enabled = True
        If (Eventdata(6) And b4) = b4 Then
            ' The resultant scan is skipped when bits b4567 equal exactly b45, and also when the
            ' low byte of EvHeadData(12) is zero, because If treats a zero And result as False.
            If (Eventdata(6) And b4567) = b45 Then
            Else
                If EvHeadData(12) And &HFF Then
                    EvResCalc()
                    Button7.Visible = True
                End If
            End If
        End If
        If (Eventdata(6) And b5) = b5 Then
        End If

    End Sub
    Private Sub EvResCalc()
        Dim evstruct As Single
        Dim evstinny As Integer
        Dim ChCount As Integer
        Dim item() As String
        Dim EHex As String
        Dim i As Integer
        Dim buf(256) As Byte
        Dim TotEvSize As Integer
        For i = 0 To 255
            buf(i) = Eventdata(i)
        Next
        ChCount = EChanCount(buf(6))
        ' Record count: the little-endian word at bytes 32 and 33, less one, times 256 bytes,
        ' divided by two bytes per channel value. Bytes 5 and 0 with ChCount 3 give (5 - 1) * 256
        ' \ 6 = 170 records.
        TotEvSize = ((buf(32) + (256 * buf(33)) - 1) * 256) \ (ChCount * 2)
        ' Records start right after the 256-byte header; flags and sizes come from the copy in buf
        ' while i walks Eventdata.
        i = 256
        ResAmax = 0
        ResBmax = 0
        For k = 0 To TotEvSize - 1
            ' A 128, 2 pair where a record should start ends the scan early with a warning; the
            ' peaks found so far are still shown.
            If Eventdata(i) = 128 And Eventdata(i + 1) = 2 Then
                MsgBox("Unexpected end marker at record " & k, vbDefaultButton2 + vbCritical)
                Exit For
            End If
            ' Turns a big-endian unsigned 16-bit pair into a signed value: bytes 255, 254 give
            ' 65534, then (32768 + 65534) Mod 65536 = 32766, and minus 32768 gives -2; bytes 0, 5
            ' give 5.
            evstinny = (32768 + Eventdata(i) * 256 + Eventdata(i + 1)) Mod 65536 - 32768
            ' The square is an Integer product; the largest, 32768 squared, still fits, and the
            ' sum is kept in a Single.
            evstruct = evstinny * evstinny
            evstinny = (32768 + Eventdata(i + 2) * 256 + Eventdata(i + 3)) Mod 65536 - 32768
            evstruct += evstinny * evstinny
            evstinny = (32768 + Eventdata(i + 4) * 256 + Eventdata(i + 5)) Mod 65536 - 32768
            evstruct += evstinny * evstinny
            ' The resultant is the whole part of the root of the three squared axes, so axes 3, 4
            ' and 0 give 5.
            evstruct = Int(Math.Sqrt(evstruct))
            If evstruct > ResAmax Then
                ResAmax = evstruct
            End If
            i += 6
            ' A second three-axis group for channel B follows only when bits b4567 equal b47 or
            ' b457. A record is 6 or 12 bytes plus the optional 2-byte fields below, and i must
            ' pass every field or later records are read out of step.
            If (buf(6) And b4567) = b47 Or (buf(6) And b4567) = b457 Then
                evstinny = (32768 + Eventdata(i) * 256 + Eventdata(i + 1)) Mod 65536 - 32768
                evstruct = evstinny * evstinny
                evstinny = (32768 + Eventdata(i + 2) * 256 + Eventdata(i + 3)) Mod 65536 - 32768
                evstruct += evstinny * evstinny
                evstinny = (32768 + Eventdata(i + 4) * 256 + Eventdata(i + 5)) Mod 65536 - 32768
                evstruct += evstinny * evstinny
                evstruct = Int(Math.Sqrt(evstruct))
                If evstruct > ResBmax Then ResBmax = evstruct
                i += 6
            End If
            If (buf(6) And b2) = b2 Then i += 2 'temp
            If (buf(6) And b3) = b3 Then i += 2 'battery
        Next

        ' The peak is converted by evalue using the channel A units code in the low bits of byte
        ' 12; each added row makes the grid 30 pixels taller.
        EHex = Eformat(evalue(0, ResAmax, buf(12) And b0123)) & EUnits("", buf(12) And b0123)
        item = {"Resultant", EHex, "", "", ""}
        With DataGridView2
            .Rows.Add(item)
            .Height += 30
        End With
        ' Channel B's row is added only for b47, not for b457, although ResBmax is computed for
        ' both.
        If (buf(6) And b4567) = b47 Then
            EHex = Eformat(evalue(0, ResBmax, buf(12) And b4567)) & EUnits("", buf(12) And b4567)
            item = {"Resultant", EHex, "", "", ""}
            With DataGridView3
                .Rows.Add(item)
                .Height += 30
            End With
        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A nonzero b1 bit opens a channel B chart unless bits b4567 equal b457; a channel A chart
        ' opens unless they equal b45, so one click can open two windows.
        If (Eventdata(6) And b1) Then
            If (Eventdata(6) And b4567) <> b457 Then
                Dim newevdisp = New chart
                newevdisp.kbut(0)
                ' Each chart gets the whole event array, that channel's peak from EvResCalc and
                ' TotInCount.
                newevdisp.evload(Eventdata, ResBmax, TotInCount, "B", 0)
                newevdisp.Text = (ehtext) & " Channel B"
                newevdisp.Show()
            End If
        End If
        If (Eventdata(6) And b4567) <> b45 Then
            Dim newevdisp = New chart
            newevdisp.kbut(0)
            newevdisp.evload(Eventdata, ResAmax, TotInCount, "A", 0)
            newevdisp.Text = (ehtext) & " Channel A"
            newevdisp.Show()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim savefile As String = ""
        Dim initDir As String = VibFilePath
        Dim typ As String = "vib files (*.vib)|*.vib"
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.InitialDirectory = initDir
        SaveFileDialog1.Filter = typ
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            savefile = SaveFileDialog1.FileName
        Else
            Exit Sub
        End If
        ' The raw event bytes are written unchanged, replacing any existing file; cancelling the
        ' dialog writes nothing.
        My.Computer.FileSystem.WriteAllBytes(savefile, Eventdata, False)
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim savefile As String = ""
        Dim initDir As String = VibFilePath
        Dim typ As String = "csv files (*.csv)|*.csv"
        Dim SaveFileDialog1 As New SaveFileDialog

        SaveFileDialog1.InitialDirectory = initDir
        SaveFileDialog1.Filter = typ
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            savefile = SaveFileDialog1.FileName
        Else
            Exit Sub
        End If

        Dim Ssep As String
        Dim lenT As Integer
        Dim linecount As Integer
        Dim wline, temp, tempT As String

        Ssep = ","                 'comma separator
        temp = "V9000"
        ' WriteAllText with append False replaces the file with the V9000 line, and the writer
        ' below reopens it in append mode for the rest.
        My.Computer.FileSystem.WriteAllText(savefile, temp & Environment.NewLine, False)

        Dim SFile As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(savefile, True)
        For df = 1 To 6
            Select Case df
                Case 1
                    temp = "Event Number"
                    ' Event and serial numbers are little-endian words, low byte first, so bytes
                    ' 10 and 1 give 266.
                    temp &= Ssep & (EvHeadData(2) + EvHeadData(3) * 256)
                Case 2
                    temp = "Serial Number"
                    temp &= Ssep & (EvHeadData(4) + EvHeadData(5) * 256)
                Case 3
                    temp = "Event Type"
                    temp = temp & Ssep & Etype(EvHeadData(6))
                Case 4
                    temp = "Units" & Ssep
                    temp = EUnits(temp, EvHeadData(12) And b0123)
                    ' A second units code from the high bits of byte 12 is added only when b7 is
                    ' set in the event type byte.
                    If (EvHeadData(6) And b7) Then
                        temp &= Ssep
                        temp = EUnits(temp, EvHeadData(12) And b4567)
                    End If
                Case 5
                    temp = "Start Date"
                    temp = temp & Ssep & Edate(EvHeadData(16), EvHeadData(17), EvHeadData(18))
                Case 6
                    temp = "Start Time"
                    temp = temp & Ssep & Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))

            End Select
            SFile.WriteLine(temp)
        Next
        SFile.WriteLine("")
        linecount = 0
        tempT = Ssep
        temp = ""
        'put settings data into file
        For cd = 1 To 64
            ' Settings go 16 per row. Each cell is preceded by a comma, so a row opens with an
            ' empty cell, and tempT adds one trailing comma. The 64 values make exactly four rows,
            ' which leaves nothing for the remainder line.
            temp &= Ssep & eisdata(cd)
            linecount += 1
            If linecount = 16 Then
                SFile.WriteLine(temp & tempT)
                temp = ""
                tempT = Ssep
                linecount = 0
            End If
        Next
        If linecount <> 0 Then SFile.WriteLine(temp & tempT) 'remaining parts
        SFile.WriteLine("")

        '16 columns for formatting
        linecount = 0
        lenT = Eventdata.Length
        temp = ""
        For dd = 0 To lenT - 1                                           'now the event data
            temp &= Ssep & Eventdata(dd)
            linecount += 1
            ' After every second byte the pair is added as a big-endian word, so bytes 1, 2 give
            ' 258; rows reset at 16, so pairs always start at an even offset. A full row holds 16
            ' byte cells, an empty cell, then 8 word cells.
            If (linecount And 1) = 0 Then tempT &= Ssep & (Eventdata(dd - 1) * 256 + Eventdata(dd))           '2 Byte summary
            If linecount = 16 Then
                SFile.WriteLine(temp & tempT)
                temp = ""
                tempT = Ssep
                linecount = 0
            End If
        Next
        ' A last partial row is written out; with an odd byte count, its final byte gets no word
        ' cell.
        If linecount <> 0 Then SFile.WriteLine(temp & tempT)
        SFile.Close()
        MsgBox("File written")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim savefile As String = ""
        Dim initDir As String = VibFilePath
        Dim typ As String = "csv files (*.csv)|*.csv"
        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.InitialDirectory = initDir
        SaveFileDialog1.Filter = typ
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            savefile = SaveFileDialog1.FileName
        Else
            Exit Sub
        End If
        ' Unlike Button5, this button leaves the CSV layout to ExportEvent and passes it only the
        ' chosen path.
        ExportEvent(savefile)
        MsgBox("File written: " & savefile)
    End Sub

End Class
