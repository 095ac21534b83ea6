Partial Public Class Multi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This routine is used to output event data to a text file
    ''' which can be read by Excel. It formats the data with the 
    ''' header information that you see in the top sectionof the 
    ''' screen, followed by the appropriate data field headings
    ''' and the data
    ''' </summary>
    Private Sub ExportEventSaved2(ByVal fnfilename As Object)
        'create a blank event header
        'this is used to fill unknown header fields
        'typically for partial events
        ReDim EvHeadData(255)


        'extract the header from the loaded data
        'these are the same for all records
        For j = 1 To 255
            ' Index 0 keeps the zero left by the ReDim; bytes 1 to 255 come from the loaded
            ' event.
            EvHeadData(j) = Eventdata(j)
        Next

        Dim csv As String = ","
        Dim session As Integer = 0

        DisplayError("", 0)
        Dim data As String
        data = "V9000"

        'write a single line to a file, overwriting what may currently exist
        My.Computer.FileSystem.WriteAllText(fnfilename, data, False)
        ' WriteAllText leaves "V9000" with no newline, and the append writer carries on from
        ' there. So the first header line reads "V9000," followed by the value from bytes 4
        ' and 5.
        Dim objWriter As System.IO.StreamWriter
        'open for append
        objWriter = My.Computer.FileSystem.OpenTextFileWriter(fnfilename, True)
        'write data to the file
        Dim loc As String = ""
        Dim GPS As String = ""
        Dim buf As Byte = EvHeadData(6) And b4567

        Select Case buf
            Case b4, b5, b6, b47, b57, b457, b567
                'standard event type - do nothing
        End Select

        For j = 1 To 8
            Select Case j
                Case 1
                    data = ""
                    ' Header words are stored low byte first: bytes 10 02 give 16 + 512 = 528.
                    data += csv + CStr(EvHeadData(4) + 256 * EvHeadData(5))
                Case 2
                    data = "Event Number"
                    data += csv + CStr(EvHeadData(2) + 256 * EvHeadData(3))
                Case 3
                    data = "Event Type"
                    data = data + csv & Etype(EvHeadData(6))
                Case 4
                    data = "Units" + csv
                    data = EUnits(data, (EvHeadData(12) And b0123))
                    ' The second unit, from the high nibble of byte 12, is written only when
                    ' bit 7 of the event type is set and the type is not &HB0.
                    If ((EvHeadData(6) And b7) <> 0) AndAlso ((EvHeadData(6) And b4567) <> b457) Then
                        data += csv
                        data = EUnits(data, (EvHeadData(12) And b4567))
                    End If
                    'updates from here down to get the start date - uses existing routine
                Case 5
                    data = "Start Date"
                    data = data + csv & Edate(EvHeadData(16), EvHeadData(17), EvHeadData(18))
                Case 6
                    data = "Start Time"
                    data = data + csv & Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                Case 7
                    data = ""
                    ' Only types with bit &H40 or &H20 set have an end time. Otherwise data
                    ' stays empty and the write below skips it.
                    If (EvHeadData(6) And b56) <> 0 Then
                        data = "End Time"
                        data = data + csv & Etime(EvHeadData(39), EvHeadData(40), EvHeadData(41))
                    End If
                Case 8
                    'Extract location data if available
                    loc = ""
                    ' A first location byte of 255 means there is no location. Otherwise all
                    ' 16 bytes from 64 to 79 are taken as characters, padding included.
                    If EvHeadData(64) <> 255 Then
                        For m = 64 To 79
                            loc += Chr(EvHeadData(m))
                        Next
                    End If
                    data = "Location"
                    data = data + csv + loc
            End Select

            If data <> "" Then objWriter.WriteLine(data)
        Next
        'add a blank line of space here - if there is no location, it is the same
        'space for GPS data
        objWriter.WriteLine("")
        '
        ' If there is GPS data, write it
        '
        If EvHeadData(&HC0) <> 255 Then
            ' The position is written only when bit 3 of byte &HC0 is set, with south and west
            ' written as negative values. The blank line follows whenever byte &HC0 is not
            ' 255.
            If ((EvHeadData(&HC0) And b3) = b3) Then
                data = "GPS" + csv
                If eGPS("ns") = "S" Then data += "-"
                data = data & llsplit(eGPS("lat"), 2) & csv
                If eGPS("we") = "W" Then data += "-"
                data = data & llsplit(eGPS("long"), 3)
                objWriter.WriteLine(data)
            End If
            'write a new line to space GPS from the data
            objWriter.WriteLine("")
        End If


        'set a variable to shut up the compiler
        Dim numch As Short = 0

        buf = EvHeadData(6) And b4567
        ' Only types &H10, &H90 and &HB0 use the single-record layout; every other type goes
        ' to the multi event format below.
        Select Case buf
            Case b4, b47 'short Tran supported in Rev10. Bargraph not
                numch = 1
            Case b457 'single channel long record block
                numch = 1
        End Select

        If numch = 1 Then
            If (EvHeadData(6) And b4) = b4 Then
                Dim tt, ttt As String
                tt = "time"
                ttt = "seconds"
                tt = tt + csv + csv + "Channel A" + csv
                ttt = ttt + csv + "L" + csv + "V" + csv + "T"
                '
                If (EvHeadData(6) And b4567) = b47 Then
                    tt = tt + csv + csv + "Channel B" + csv
                    ttt = ttt + csv + "L" + csv + "V" + csv + "T"
                End If
                '
                If (EvHeadData(6) And b2) = b2 Then
                    tt = tt + csv + "Air OP"
                    ttt = ttt + csv + "Pa"
                End If

                If (EvHeadData(6) And b3) = b3 Then
                    If testmode = 1 Then
                        ' session is 0 throughout this routine, so the counter heading and
                        ' column are never written here. The counter bytes are still skipped.
                        If session = 1 Then
                            tt = tt + csv + "reading"
                            ttt = ttt + csv + "counter"
                        End If
                    End If
                End If
                ' The two heading lines must match the columns written for each record.
                ' Channel B words of &HB0 events are read but not written, so no heading is
                ' added for them.
                objWriter.WriteLine(tt)
                objWriter.WriteLine(ttt)
                '
                Dim numchans As Integer = EChanCount(EvHeadData(6))
                ' The count is the value at bytes 32 and 33, less one, times 256 bytes,
                ' divided by 2 bytes per value for each of the EChanCount values. For a value
                ' of 5 and 3 values per record: (4 × 256) / 6 = 170.67, of which the whole
                ' 170 records are read.
                Dim nrec = ((EvHeadData(32) + 256 * EvHeadData(33) - 1) * 256) \ (numchans * 2)
                Dim hf As Integer = 256 'first data point skipping header
                Dim value As Single
                Dim factor As Single
                Dim Ar As Single
                'scale factor for data
                'Voltage (X 0.0183 / 1.828)
                'Temperature (X 0.0152)
                'Pressure (X 1)
                factor = evalue(0, 1, (EvHeadData(12) And b0123))
                Ar = evalue(0, 1, (EvHeadData(12) And b4567))
                For ic = 0 To nrec - 1
                    ' Each record adds one thousandth to the seconds column, so record 1234
                    ' prints as 1.234.
                    data = ic / 1000 'put the time to 3 places
                    ' The end marker is checked only at the start of a record. Finding it
                    ' stops the readings early but keeps the rows already written.
                    If ((Eventdata(hf) = &H80) And (Eventdata(hf + 1) = &H2)) Then 'end marker found
                        MsgBox("Unexpected end marker at record " + CStr(ic), 16 + 256)
                        Exit For
                    End If
                    For ik = 1 To 3
                        ' Reads a big-endian 16-bit two's-complement word. Adding &H8000,
                        ' taking Mod &H10000 and subtracting &H8000 gives the sign. Bytes FF
                        ' FE give &H17FFE Mod &H10000 = &H7FFE, minus &H8000 = -2. Bytes 00 05
                        ' give 5.
                        value = ((&H8000 + 256 * Eventdata(hf) + Eventdata(hf + 1)) Mod &H10000) - &H8000
                        value *= factor
                        data += csv + CStr(value)
                        hf += 2
                    Next
                    If ((EvHeadData(6) And b4567) = b47) Or ((EvHeadData(6) And b4567) = b457) Then
                        For ik = 1 To 3
                            value = ((&H8000 + 256 * Eventdata(hf) + Eventdata(hf + 1)) Mod &H10000) - &H8000
                            'don't record screen position information
                            If (EvHeadData(6) And b4567) <> b457 Then
                                value *= Ar
                                data += csv + CStr(value)
                            End If
                            hf += 2
                        Next
                    End If
                    'refreshing record for test purposes
                    If ((EvHeadData(6) And b2) = b2) Then
                        value = ((&H8000 + 256 * Eventdata(hf) + Eventdata(hf + 1)) Mod &H10000) - &H8000
                        ' The air word is scaled by a fixed 0.1, not by the unit code.
                        value = value * 0.1
                        data += csv + CStr(value)
                        hf += 2
                    End If

                    'add record counter for test purposes
                    If ((EvHeadData(6) And b3) = b3) Then
                        If testmode = 1 Then
                            value = 256 * CShort(Eventdata(hf)) + CShort(Eventdata(hf + 1))
                            If session = 1 Then
                                data += csv + CStr(value)
                            End If
                        End If
                        hf += 2 'increment data pointer
                    End If
                    objWriter.WriteLine(data)
                Next
            End If
        Else  'multi event format
            'first write the sample data records
            If (EvHeadData(6) And b6) = b6 Then
                Dim aa(25) As UInteger
                Dim curblock As Integer
                curblock = 1
                Dim start_point, end_point, adj As UInteger
                'sample interval
                Dim rval As Double
                'other variables for time
                Dim ctime, ntime As DateTime
                Dim hhf, rhh, i, trec, totSecs As Integer
                Dim ms As Single
                Dim factor As Single
                Dim nrecs As Integer
                ' adj ends up as &H7FFFFFFF; a block link holding that value ends the chain
                ' walk.
                adj = &H7F800000UI
                adj = adj + &HFF + &HFF00 + &HFF0000
                start_point = EAddr(EvHeadData, 24)
                end_point = EAddr(EvHeadData, 28)
                ' Each block found here becomes one summary row, written before the hourly
                ' records.
                While (end_point <> adj)
                    data = ""
                    ' Links are stored as addresses. Subtracting the start address from header
                    ' offset 24 turns each link into an index into Eventdata. The walk stops
                    ' if the 32-byte block at that index is not wholly in the loaded data or
                    ' does not begin with an &H80 block marker.
                    end_point -= start_point
                    If end_point > Eventdata.Count - 32 Then
                        Exit While
                    End If
                    If Eventdata(end_point) <> &H80 Then Exit While
                    ' From aa(1) on, each block's index is kept for the hour loop below. aa
                    ' grows past its 25 blocks after the fixed first entry.
                    If curblock > UBound(aa) Then ReDim Preserve aa(curblock)
                    aa(curblock) = end_point
                    curblock += 1
                    data = Etime(Eventdata(end_point + 14), Eventdata(end_point + 15), 0)
                    data = data + csv & evalue(Eventdata(end_point + 9), Eventdata(end_point + 8), EvHeadData(12) And b0123)
                    data = data + csv & evalue(Eventdata(end_point + 11), Eventdata(end_point + 10), EvHeadData(12) And b0123)
                    data = data + csv & evalue(Eventdata(end_point + 13), Eventdata(end_point + 12), EvHeadData(12) And b0123)
                    If (EvHeadData(6) And b5) = b5 Then
                        data += csv
                        data = data + csv & Edate(Eventdata(end_point + 21), Eventdata(end_point + 22), Eventdata(end_point + 23))
                        data = data + csv & Etime(Eventdata(end_point + 20), Eventdata(end_point + 19), Eventdata(end_point + 18))
                        data = data + csv & evalue(Eventdata(end_point + 16), Eventdata(end_point + 17), EvHeadData(12) And b4567)
                    End If
                    objWriter.WriteLine(data)
                    ' The next link sits 28 bytes into the current block and is rebased at the
                    ' top of the loop.
                    end_point = EAddr(Eventdata, end_point + 28)
                End While
                objWriter.WriteLine("")
                objWriter.WriteLine("")
                objWriter.WriteLine("VDV,X,Y,Z")
                '
                nrecs = 256 'first data point following the header
                rval = 30 '3 channels at 10 bytes per record, 254 records at 30 seconds for each sample
                ctime = Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                ' Hour bytes go through Val(Hex()), so each nibble is read as a decimal digit:
                ' a stored &H14 becomes 14, not 20. Minute, second and date bytes are read the
                ' same way below.
                hhf = Val(Hex(EvHeadData(19)))
                ' When the end date byte differs from the start date byte, 24 is added to the
                ' end hour so the hour loop runs past midnight. A start hour of 22 and an end
                ' hour of 1 give hours 22 to 25.
                If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                    rhh = Val(Hex(EvHeadData(39)))
                Else
                    rhh = Val(Hex(EvHeadData(39))) + 24
                End If
                '
                curblock = 0
                ' aa(0) = &HE0 makes the first hour read from &HE0 + 32 = 256, the first byte
                ' after the header. Later hours read 32 bytes past the block index saved by
                ' the walk above.
                aa(curblock) = &HE0UI
                Do
                    If hhf = Val(Hex(EvHeadData(19))) Then
                        ' Only the starting hour begins part way through, so its minutes and
                        ' seconds count as time already gone. Every other hour starts at zero.
                        totSecs = 60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21)))
                    Else
                        totSecs = 0
                    End If
                    If hhf = rhh Then
                        totSecs = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - totSecs
                        If totSecs <= 0 Then Exit Do
                        ' In the last hour the span runs up to the end minutes and seconds,
                        ' and one record fewer is taken.
                        trec = totSecs / rval - 1
                    Else
                        totSecs = 3600 - totSecs
                        ' VDV rows are 30 seconds apart, and assigning the Double quotient to
                        ' an Integer rounds it. A start at 10:14:20 leaves 3600 - 860 = 2740
                        ' seconds, which gives 91 records.
                        trec = totSecs / rval
                    End If
                    ' hhf advances before the Loop Until test, so the loop ends once the hour
                    ' equal to rhh has been handled.
                    hhf += 1
                    nrecs = 32 + aa(curblock)
                    curblock += 1
                    'read specified number of records 
                    'write the data to the file
                    'make sure you advance the correct number of pointers
                    'make Sure there is data in the file to write to the output
                    If trec <= 0 Then Exit Do
                    ' An &H80 &H01 pair at a record start marks an hour block. Meeting one
                    ' before any record is read stops the export, and rows already written
                    ' stay in the file.
                    If ((Eventdata(nrecs) = &H80) And (Eventdata(nrecs + 1) = &H1)) Then   'check for unexpected immediate data 
                        DisplayError("Export: Data Processing Error - Immediate Hour Block", 0 + 2)
                        Exit Do
                    End If
                    ' An Exit Do inside this For leaves the whole hour loop, not only the
                    ' current hour.
                    For ic = 1 To trec
                        ' The row time is taken before ctime advances, so the first row
                        ' carries the event start time.
                        data = ctime.ToString("HH:mm:ss")    'take the time from the data preceding the record
                        ntime = DateAdd(DateInterval.Second, rval, ctime)
                        ctime = ntime
                        If ((Eventdata(nrecs) = &H80) And (Eventdata(nrecs + 1) = &H1)) Then   'check for unexpected immediate data 
                            DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " + CStr(trec), 0 + 2)
                            Exit Do
                        End If
                        For i = 1 To 3
                            ' VDV words are scaled by a fixed 0.001, not by the header unit
                            ' code.
                            ms = ((&H8000 + 256 * Eventdata(nrecs) + Eventdata(nrecs + 1)) Mod &H10000) - &H8000
                            ms = ms * 0.001
                            data += csv + CStr(ms)
                            nrecs += 2
                        Next
                        ' The counter word after each record is skipped even when it is not
                        ' printed, which keeps nrecs on record boundaries.
                        If ((EvHeadData(6) And b3) = b3) Then
                            If testmode = 1 Then
                                ms = 256 * CShort(Eventdata(nrecs)) + CShort(Eventdata(nrecs + 1))
                                data += csv + CStr(ms)
                            End If
                            nrecs += 2 'increment data pointer
                        End If
                        objWriter.WriteLine(data)
                    Next
                Loop Until hhf > rhh
                '
                If (EvHeadData(6) And b5) = b5 Then
                    objWriter.WriteLine("")
                    objWriter.WriteLine("")
                    objWriter.WriteLine("Continuous,L,V,T")
                    nrecs = 256 'skip first data point
                    ' Continuous rows are spaced by the interval in byte 13, in seconds.
                    rval = EvHeadData(13)
                    factor = evalue(0, 1, (EvHeadData(12) And b4567))
                    ctime = Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                    hhf = Val(Hex(EvHeadData(19)))
                    If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                        rhh = Val(Hex(EvHeadData(39)))
                    Else
                        If (EvHeadData(6) And &HFFFFFFFF) <> 0 Then
                            rhh = Val(Hex(EvHeadData(39))) + 24
                        Else
                            rhh = 24
                        End If
                    End If
                    'adjustment factor to start data withing the first record following a 
                    'new strike - adjust recording interval for short recording interval
                    '(test mode)
                    'set an array of permitted blocks - 26 bocks of data, more when the walk above found more
                    curblock = 0
                    aa(curblock) = &HE0UI
                    Do
                        If hhf = Val(Hex(EvHeadData(19))) Then
                            totSecs = 60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21)))
                        Else
                            totSecs = 0
                        End If
                        If hhf = rhh Then
                            totSecs = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - totSecs
                            If totSecs <= 0 Then Exit Do
                            ' Int truncates, so a part interval at the end of the hour gives
                            ' no row. For example, 2740 seconds at a 60-second interval give
                            ' 45 rows.
                            trec = Int(totSecs / EvHeadData(13))
                        Else
                            totSecs = 3600 - totSecs
                            trec = Int(totSecs / EvHeadData(13))

                        End If
                        hhf += 1
                        nrecs = 32 + aa(curblock)
                        If (EvHeadData(6) And b3) = b3 Then  'adjust for recording interval
                            ' In each hourly block the continuous records follow the VDV
                            ' records. The 720 and 960 offsets match 120 half-minute VDV
                            ' records of 6 bytes each, or 8 bytes each with the counter word.
                            nrecs = 960 + nrecs
                        Else
                            nrecs = 720 + nrecs
                        End If
                        curblock += 1
                        'read specified number of records 
                        'write the data to the file
                        'make sure you advance the correct number of pointers
                        'make Sure there is data in the file to write to the output
                        If trec <= 0 Then Exit Do
                        If ((Eventdata(nrecs) = &H80) And (Eventdata(nrecs + 1) = &H1)) Then   'check for unexpected immediate data 
                            DisplayError(ctime + " Export: Data Processing Error - Immediate Hour Block", 0 + 2)
                            Exit Do
                        End If
                        For ic = 1 To trec
                            data = ctime.ToString("HH:mm:ss")    'take the time from the data preceding the record
                            ntime = DateAdd(DateInterval.Second, rval, ctime)
                            ctime = ntime
                            If ((Eventdata(nrecs) = &H80) And (Eventdata(nrecs + 1) = &H1)) Then   'check for unexpected immediate data 
                                'if this is the last record then adjust for the full number of samples
                                If ic = trec Then
                                    ' On the last record of an hour an hour-block marker is
                                    ' tolerated. nrecs steps back one record (6 bytes, or 8
                                    ' with the counter), so the previous record's values are
                                    ' written again in place of the marker.
                                    nrecs -= 6
                                    If (EvHeadData(6) And b3) = b3 Then nrecs -= 2
                                Else
                                    DisplayError(ctime + " Export: Data Processing Error - Unexpected Hour Block at record " + CStr(trec), 0 + 2)
                                    Exit Do
                                End If
                            End If
                            For i = 1 To 3
                                ms = ((&H8000 + 256 * Eventdata(nrecs) + Eventdata(nrecs + 1)) Mod &H10000) - &H8000
                                ms *= factor
                                data += csv + CStr(ms)
                                nrecs += 2
                            Next
                            If ((EvHeadData(6) And b3) = b3) Then
                                If testmode = 1 Then
                                    ms = 256 * CShort(Eventdata(nrecs)) + CShort(Eventdata(nrecs + 1))
                                    data += csv + CStr(ms)
                                End If
                                nrecs += 2 'increment data pointer
                            End If
                            objWriter.WriteLine(data)
                        Next
                    Loop Until hhf > rhh
                End If
            ElseIf (EvHeadData(6) And b45) = b45 Then
                'now dealing with either no histories or 2-channel histories
                Dim aa(25) As UInteger
                Dim curblock As Integer
                curblock = 1
                Dim start_point, end_point, adj As UInteger
                'recording interval
                Dim drval As Double
                'other variables for time
                Dim ctime, ntime As DateTime
                Dim hhf, rhh, i, trec, totSecs, SecTime As Integer
                Dim ms As Single
                Dim factor As Single
                Dim nrecs As Integer
                'first write the sample data records
                'all overnight pages are the same here
                adj = &H7F800000UI
                adj = adj + &HFF + &HFF00 + &HFF0000
                start_point = EAddr(EvHeadData, 24)
                end_point = EAddr(EvHeadData, 28)
                ' Same chain walk as in the &H40 format, except that each block row here holds
                ' only the date, time and value at bytes 16 to 23.
                While (end_point <> adj)
                    data = ""
                    end_point -= start_point
                    If end_point > Eventdata.Count - 32 Then
                        Exit While
                    End If
                    If Eventdata(end_point) <> &H80 Then Exit While
                    If curblock > UBound(aa) Then ReDim Preserve aa(curblock)
                    aa(curblock) = end_point
                    curblock += 1
                    data = data + csv & Edate(Eventdata(end_point + 21), Eventdata(end_point + 22), Eventdata(end_point + 23))
                    data = data + csv & Etime(Eventdata(end_point + 20), Eventdata(end_point + 19), Eventdata(end_point + 18))
                    data = data + csv & evalue(Eventdata(end_point + 16), Eventdata(end_point + 17), EvHeadData(12) And b4567)   'event refran a is not date sensitive
                    objWriter.WriteLine(data)
                    end_point = EAddr(Eventdata, end_point + 28)
                End While
                'start for the expanded data
                objWriter.WriteLine("Continuous,,CH B")
                objWriter.WriteLine(",L,V,T")
                '
                nrecs = &H100 'first data point following the header
                factor = evalue(0, 1, (EvHeadData(12) And b4567))
                drval = EvHeadData(13)
                ctime = Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                hhf = Val(Hex(EvHeadData(19)))
                ' When the event ends on the next date, 24 is added to the end hour.
                If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                    rhh = Val(Hex(EvHeadData(39)))
                Else
                    rhh = Val(Hex(EvHeadData(39))) + 24
                End If

                curblock = 0
                ' As before, the first hour reads from byte 256.
                aa(curblock) = &HE0UI
                '
                Do
                    '
                    If hhf = Val(Hex(EvHeadData(19))) Then
                        totSecs = 60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21)))
                    Else
                        totSecs = 0
                    End If
                    If hhf = rhh Then
                        totSecs = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - totSecs
                        If totSecs <= 0 Then Exit Do
                        trec = Int(totSecs / EvHeadData(13))
                    Else
                        totSecs = 3600 - totSecs
                        trec = Int(totSecs / EvHeadData(13))
                    End If
                    '
                    'make a compensation for the immediate start time
                    'for the Event from the Continuous setting
                    hhf += 1
                    ' Once hhf has advanced, if the next hour is the last and its end time
                    ' falls within one recording interval, this hour writes one record fewer.
                    If hhf = rhh Then
                        SecTime = 0
                        SecTime = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41)))
                        If SecTime < drval Then
                            trec = trec - 1
                        End If
                    End If


                    nrecs = 32 + aa(curblock)
                    curblock += 1
                    '
                    'read specified number of records 
                    'write the data to the file
                    'make sure you advance the correct number of pointers
                    'make Sure there is data in the file to write to the output
                    If trec <= 0 Then Exit Do
                    If ((Eventdata(nrecs) = &H80) And (Eventdata(nrecs + 1) = &H1)) Then   'check for unexpected immediate data 
                        DisplayError("Export: Data Processing Error - Immediate Hour Block", 0 + 2)
                        Exit Do
                    End If
                    For ic = 1 To trec
                        ' The time of day (also after midnight) in the culture's long time
                        ' format, unlike the HH:mm:ss rows of the &H40 format.
                        data = ctime.ToString("T")
                        ntime = DateAdd(DateInterval.Second, drval, ctime)
                        ctime = ntime
                        If ((Eventdata(nrecs) = &H80) And (Eventdata(nrecs + 1) = &H1)) Then   'check for unexpected immediate data 
                            DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " + CStr(trec), 0 + 2)
                            Exit Do
                        End If
                        '
                        For i = 1 To 3
                            ms = ((&H8000 + 256 * Eventdata(nrecs) + Eventdata(nrecs + 1)) Mod &H10000) - &H8000
                            ms *= factor
                            data += csv + CStr(ms)
                            nrecs += 2
                        Next
                        '
                        If ((EvHeadData(6) And b3) = b3) Then
                            If testmode = 1 Then
                                ms = 256 * CShort(Eventdata(nrecs)) + CShort(Eventdata(nrecs + 1))
                                data += csv + CStr(ms)
                            End If
                            nrecs += 2 'increment data pointer
                        End If
                        '
                        objWriter.WriteLine(data)
                    Next
                Loop Until hhf > rhh
            ElseIf (EvHeadData(6) And b5) = b5 Then 'OK for either 0 or 20 single channel histories
                Dim aa(25) As UInteger
                Dim curblock As Integer
                curblock = 1
                Dim start_point, end_point, adj As UInteger
                'recording interval
                Dim drval As Double
                'other variables for time
                Dim ctime, ntime As DateTime
                Dim hhf, rhh, i, trec, totSecs, SecA As Integer
                Dim ms As Single
                Dim nrecs As Integer
                'first write the sample data records
                adj = &H7F800000UI
                adj = adj + &HFF + &HFF00 + &HFF0000
                start_point = EAddr(EvHeadData, 24)
                end_point = EAddr(EvHeadData, 28)
                ' Same chain walk. Channel A's date, time and value are at bytes 8 to 15, and
                ' &HA0 blocks add channel B's at bytes 16 to 23.
                While (end_point <> adj)
                    data = ""
                    end_point -= start_point
                    If end_point > Eventdata.Count - 32 Then
                        Exit While
                    End If
                    If Eventdata(end_point) <> &H80 Then Exit While
                    If curblock > UBound(aa) Then ReDim Preserve aa(curblock)
                    aa(curblock) = end_point
                    curblock += 1
                    data = data + csv & Edate(Eventdata(end_point + 13), Eventdata(end_point + 14), Eventdata(end_point + 15))
                    data = data + csv & Etime(Eventdata(end_point + 12), Eventdata(end_point + 11), Eventdata(end_point + 10))
                    data = data + csv & evalue(Eventdata(end_point + 8), Eventdata(end_point + 9), EvHeadData(12) And b0123)   'event refran a is not date sensitive
                    If (EvHeadData(6) And b4567) = b57 Then
                        data = data + csv & Edate(Eventdata(end_point + 21), Eventdata(end_point + 22), Eventdata(end_point + 23))
                        data = data + csv & Etime(Eventdata(end_point + 20), Eventdata(end_point + 19), Eventdata(end_point + 18))
                        data = data + csv & evalue(Eventdata(end_point + 16), Eventdata(end_point + 17), EvHeadData(12) And b4567)
                    End If
                    objWriter.WriteLine(data)
                    end_point = EAddr(Eventdata, end_point + 28)
                End While
                If (EvHeadData(6) And b4567) = b57 Then
                    objWriter.WriteLine("Continuous,,CH A,,,CH B")
                    objWriter.WriteLine(",L,V,T,L,V,T")
                Else
                    objWriter.WriteLine("Continuous,,CH A")
                    objWriter.WriteLine(",L,V,T")
                End If
                '
                nrecs = &H100 'first data point following the header
                Dim scaleA, scaleB As Single
                scaleA = evalue(0, 1, (EvHeadData(12) And b0123)) 'get the scale factor for A. The low order bits are for Chan A
                scaleB = evalue(0, 1, (EvHeadData(12) And b4567)) 'get the scale factor for B. The high order bits are for Chan B
                drval = EvHeadData(13)
                ctime = Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                hhf = Val(Hex(EvHeadData(19)))
                If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                    rhh = Val(Hex(EvHeadData(39)))
                Else
                    rhh = Val(Hex(EvHeadData(39))) + 24
                End If

                curblock = 0
                ' As before, the first hour reads from byte 256.
                aa(curblock) = &HE0UI
                '
                Do
                    'make an adjustment so that multi starts at the strike time 
                    'as for continuous
                    'extract the record to start. rsa = record start A
                    'adjustment of count for first record
                    'only start if the adjustment is 10 or less
                    '
                    'if a data starts with a partial page of data, this has to read the first few records
                    'from this page and then jump to the next page. Must test to see if the page is gone
                    '
                    If hhf = Val(Hex(EvHeadData(19))) Then
                        totSecs = 60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21)))
                    Else
                        totSecs = 0
                    End If
                    If hhf = rhh Then
                        totSecs = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - totSecs
                        If totSecs <= 0 Then Exit Do
                        trec = Int(totSecs / EvHeadData(13))
                    Else
                        totSecs = 3600 - totSecs
                        trec = Int(totSecs / EvHeadData(13))
                    End If
                    'make a compensation for the immediate start time
                    'for the Event from the Continuous setting
                    hhf += 1
                    If hhf = rhh Then
                        SecA = 0
                        SecA = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41)))
                        If SecA < drval Then
                            trec = trec - 1
                        End If
                    End If
                    nrecs = 32 + aa(curblock)
                    curblock += 1
                    'read specified number of records 
                    'write the data to the file
                    'make sure you advance the correct number of pointers
                    'make Sure there is data in the file to write to the output
                    If trec <= 0 Then Exit Do
                    If ((Eventdata(nrecs) = &H80) And (Eventdata(nrecs + 1) = &H1)) Then   'check for unexpected immediate data 
                        DisplayError("Export: Data Processing Error - Immediate Hour Block", 0 + 2)
                        Exit Do
                    End If
                    For ic = 1 To trec
                        data = ctime.ToString("T")
                        ntime = DateAdd(DateInterval.Second, drval, ctime)
                        ctime = ntime
                        If ((Eventdata(nrecs) = &H80) And (Eventdata(nrecs + 1) = &H1)) Then   'check for unexpected immediate data 
                            DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " + CStr(trec), 0 + 2)
                            Exit Do
                        End If
                        '
                        For i = 1 To 3
                            ms = ((&H8000 + 256 * Eventdata(nrecs) + Eventdata(nrecs + 1)) Mod &H10000) - &H8000
                            ms *= scaleA
                            data += csv + CStr(ms)
                            nrecs += 2
                        Next
                        '
                        If (EvHeadData(6) And b4567) = b57 Then
                            For i = 1 To 3
                                ms = ((&H8000 + 256 * Eventdata(nrecs) + Eventdata(nrecs + 1)) Mod &H10000) - &H8000
                                ms *= scaleB
                                data += csv + CStr(ms)
                                nrecs += 2
                            Next
                        End If
                        If ((EvHeadData(6) And b3) = b3) Then
                            If testmode = 1 Then
                                ms = 256 * CShort(Eventdata(nrecs)) + CShort(Eventdata(nrecs + 1))
                                data += csv + CStr(ms)
                            End If
                            nrecs += 2 'increment data pointer
                        End If
                        '
                        objWriter.WriteLine(data)
                    Next
                    ' Each hour is followed by a blank line in this format only.
                    objWriter.WriteLine("")
                Loop Until hhf > rhh
            End If
        End If
        'close the open file
        objWriter.Close()
    End Sub
End Class
