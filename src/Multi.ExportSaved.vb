' Writes one recorded event, held as raw bytes in Eventdata, to a comma-separated text file at the
' path the caller passes. Bytes 1 to 255 are copied into EvHeadData and every header field is read
' from that copy, while waveform, trace and chained-header bytes are read from Eventdata through
' running offsets. The method first writes lines for serial number, event number, type, units,
' start date, start time, location and optional GPS. It then picks one layout from the high nibble
' of header byte 6: vector waveform, immediate event with VDV and optional trace blocks,
' combination event, or continuous event. The last three layouts first walk a chain of 32-byte
' headers and store their positions in evptr, which the hour-by-hour loops after them need to find
' each hour's data.
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Partial Public Class Multi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' fnfilename is passed as the path to both WriteAllText and OpenTextFileWriter, so any
    ''' existing file is replaced. Eventdata needs at least 256 elements for the header copy, and
    ''' the vector branch reads from index 256 on.
    ''' </summary>
    Private Sub ExportEventSaved(ByVal fnfilename As Object)
        ' save single event data to file
        ReDim EvHeadData(255) ' Helps save some time later
        ' Index 0 of EvHeadData keeps its default value; the remaining indexes match Eventdata, so
        ' EvHeadData(6) is the same byte as Eventdata(6).
        For index As Integer = 1 To 255
            EvHeadData(index) = Eventdata(index)
        Next
        Dim i As Integer
        Dim Printit As Integer
        Dim seperator As String
        Dim OutLine As String
        Dim side As String
        seperator = ","
        Printit = 0
        ' This first call passes an empty message and 0, before any output is written; problems
        ' found later are passed with level 2.
        DisplayError("", 0)
        OutLine = "V9000"
        ' WriteAllText with append set to False truncates the file and writes V9000 with no line
        ' break, so the first WriteLine below continues that line and the file begins "V9000
        ' Serial Number,...".
        My.Computer.FileSystem.WriteAllText(fnfilename, OutLine, False)
        Dim objWriter As IO.StreamWriter
        ' The writer appends after that text and stays open until the Close at the end of the
        ' method; every later line goes through it.
        objWriter = My.Computer.FileSystem.OpenTextFileWriter(fnfilename, True)
        OutLine = ""
        Dim type As String = ""
        Select Case (EvHeadData(6) And b4567) ' unmask bit 8 which indicates which event (most signifcant hi nibble)
            Case b4
            Case b5, b6, b47, b57, b457, b567
            Case Else ' other types
        End Select
        For i = 1 To 7
            Select Case i
                Case 1
                    OutLine = " Serial Number"
                    ' Header words are little-endian, low byte first: bytes 4 and 5 holding 57 and
                    ' 48 give 57 + 256 * 48 = 12345.
                    OutLine += seperator + CStr(EvHeadData(4) + 256 * EvHeadData(5))
                Case 2
                    OutLine = "Event Number"
                    OutLine += seperator + CStr(EvHeadData(2) + 256 * EvHeadData(3))
                Case 3
                    OutLine = "Event Type"
                    OutLine = OutLine + seperator & Etype(EvHeadData(6))
                Case 4
                    OutLine = "Units" + seperator
                    ' EUnits gets the line built so far and returns it with the unit text for the
                    ' low nibble of byte 12 added. A second unit from the high nibble is added
                    ' only when byte 6 has the b7 bit set and its high nibble is not the b457
                    ' pattern.
                    OutLine = EUnits(OutLine, EvHeadData(12) And b0123)
                    If Not (EvHeadData(6) And b7) = 0 Then
                        If Not (EvHeadData(6) And b4567) = b457 Then
                            OutLine += seperator
                            OutLine = EUnits(OutLine, EvHeadData(12) And b4567)
                        End If
                    End If
                Case 5
                    OutLine = "Start Date"
                    ' Bytes 16 to 18 and 19 to 21 feed Edate and Etime here and are read again
                    ' later as BCD to find where the hourly blocks start.
                    OutLine = OutLine + seperator & Edate(EvHeadData(16), EvHeadData(17), EvHeadData(18))
                Case 6
                    OutLine = "Start Time"
                    OutLine = OutLine + seperator & Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                Case 7
                    Dim s As String = ""
                    Dim r As Integer
                    ' Each of bytes 64 to 79 becomes one character through Chr, padding bytes
                    ' included. When the first byte is 255 no characters are taken and the value
                    ' after the comma is left empty.
                    If Not EvHeadData(64) = 255 Then
                        For r = 64 To 79
                            s += Chr(EvHeadData(r))
                        Next
                    End If
                    OutLine = "Location"
                    OutLine = OutLine + seperator & s
            End Select
            ' Each of the seven cases sets OutLine afresh, so each pass writes exactly one header
            ' line.
            objWriter.WriteLine(OutLine)
        Next i

        'Gps information
        If Not EvHeadData(192) = 255 Then
            ' The GPS line is written only when byte 192 is not 255 and has the b3 bit set. Its
            ' values come from eGPS, with a minus sign before the latitude for S and before the
            ' longitude for W; llsplit gets 2 for latitude and 3 for longitude.
            If (EvHeadData(192) And b3) = b3 Then ' GPS data exists
                OutLine = "GPS" & seperator
                If eGPS("ns") = "S" Then
                    OutLine = OutLine & "-"
                End If
                OutLine = OutLine & llsplit(eGPS("lat"), 2) & seperator
                If eGPS("we") = "W" Then
                    OutLine = OutLine & "-"
                End If
                OutLine = OutLine & llsplit(eGPS("long"), 3)
                objWriter.WriteLine(OutLine)
            End If
        End If

        'format waveform here
        objWriter.WriteLine("")
        ' channel is set to 1 only for the b4, b47 and b457 patterns of byte 6's high nibble. That
        ' test is checked ahead of every other branch, so such events are never exported as
        ' immediate, combination or continuous.
        Dim channel As Short = 0
        Select Case EvHeadData(6) And b4567 ' unmask bits saying which channel is being used
            Case b4, b47, b457 'x12, x123
                channel = 1
            Case Else
        End Select
        If channel = 1 Then ' if channel = 1 then vector has been selected
            If (EvHeadData(6) And b4) = b4 Then
                'Channel A vector
                Dim itemheader1 As String
                Dim itemheader2 As String
                ' Each channel has three columns after the time column. The first header row puts
                ' the channel name over the middle one, so "Channel A" and "Channel B" sit above
                ' their V columns in the second row.
                itemheader1 = "time" + seperator + seperator + "Channel A" + seperator
                itemheader2 = "seconds" + seperator + "L" + seperator + "V" + seperator + "T"
                ' Channel B columns are named only for b47. For b457, the three channel B samples
                ' are still stepped over in each record but are not printed.
                If (EvHeadData(6) And b4567) = b47 Then 'channel B
                    itemheader1 = itemheader1 + seperator + seperator + "Channel B" + seperator
                    itemheader2 = itemheader2 + seperator + "L" + seperator + "V" + seperator + "T"
                End If
                'air option
                If (EvHeadData(6) And b2) = b2 Then
                    itemheader1 = itemheader1 + seperator + "Air OP"
                    itemheader2 = itemheader2 + seperator + "Pa"
                End If
                If (EvHeadData(6) And b3) = b3 Then
                    If testmode = 1 Then
                        ' The reading and counter columns are named only when b3 is set and
                        ' testmode and Printit are both 1, the same conditions under which each
                        ' record prints its counter value.
                        If Printit = 1 Then
                            itemheader1 = itemheader1 + seperator + "reading"
                            itemheader2 = itemheader2 + seperator + "counter"
                        End If
                    End If
                End If
                objWriter.WriteLine(itemheader1)
                objWriter.WriteLine(itemheader2)
                Dim numchans As Integer = CInt(EChanCount(EvHeadData(6)))
                Dim sample As Single
                Dim numrecords As Integer
                ' Bytes 32 and 33 form a little-endian page count. One page is left out, and the
                ' remaining pages of 256 bytes are divided into records of numchans two-byte
                ' samples. With 5 pages and numchans 3, (4 * 256) \ 6 = 170 records; integer
                ' division drops the 4 leftover bytes.
                numrecords = ((EvHeadData(32) + 256 * EvHeadData(33) - 1) * 256) \ (numchans * 2)  ' multiply by pages = 256 to get numrecords
                Dim offset As Integer
                ' Waveform bytes start at index 256, just past the header bytes copied above, and
                ' offset advances by two for each sample read.
                offset = 256
                Dim xconvert, yconvert As Single
                ' evalue gets the byte pair 0 and 1, the same form it gets for stored two-byte
                ' values elsewhere. The result multiplies every raw sample: low-nibble units for
                ' channel A, high-nibble units for channel B.
                xconvert = CSng(evalue(0, 1, EvHeadData(12) And b0123))
                yconvert = CSng(evalue(0, 1, EvHeadData(12) And b4567))
                Dim record, chan, checkvalue As Integer
                For record = 0 To numrecords - 1
                    ' The first column is the record index divided by 1000 with floating division,
                    ' so record 1500 prints as 1.5.
                    side = CStr(record / 1000)
                    ' A record beginning with the bytes &H80 &H02 ends the waveform with a message
                    ' box. Rows already written stay in the file, and the writer is still closed
                    ' at the end.
                    If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H2) Then
                        ' Check for end of waveform marker respectively
                        MsgBox("Unexpected end marker at record " & CStr(record), vbCritical + vbDefaultButton2)
                        Exit For
                    End If
                    For chan = 1 To 3 'X Y Z
                        ' The two bytes are read high byte first and made signed. For &HFF &HFE:
                        ' 32768 + 65534 = 98302, Mod 65536 gives 32766, minus 32768 gives -2. For
                        ' &H01 &H00 the result is 256.
                        sample = (32768 + 256 * Eventdata(offset) + Eventdata(offset + 1)) Mod 65536 - 32768
                        sample = sample * xconvert
                        side = side & seperator & CStr(sample)
                        offset = offset + 2
                    Next
                    ' if Channel  B use
                    If (EvHeadData(6) And b4567) = b47 Or (EvHeadData(6) And b4567) = b457 Then
                        ' For b457 the samples are read and discarded so that offset still moves
                        ' six bytes and the air and counter values after them stay aligned.
                        For checkvalue = 1 To 3 'T L V
                            sample = (32768 + 256 * Eventdata(offset) + Eventdata(offset + 1)) Mod 65536 - 32768
                            If Not (EvHeadData(6) And b4567) = b457 Then
                                sample = sample * yconvert
                                side = side & seperator & CStr(sample)
                            End If
                            offset = offset + 2
                        Next
                    End If
                    If (EvHeadData(6) And b2) = b2 Then ' air option
                        sample = (32768 + 256 * Eventdata(offset) + Eventdata(offset + 1)) Mod 65536 - 32768
                        ' Air samples use a fixed factor of 0.1 instead of a unit code, matching
                        ' the Pa column.
                        sample = CSng(sample * 0.1)
                        side = side & seperator & CStr(sample)
                        offset = offset + 2
                    End If
                    If (EvHeadData(6) And b3) = b3 Then ' counter
                        If testmode = 1 Then
                            sample = 256 * Eventdata(offset) + Eventdata(offset + 1)
                            If Printit = 1 Then
                                side = side & seperator & CStr(sample)
                            End If
                        End If
                        ' The two counter bytes are skipped whenever b3 is set, whether printed or
                        ' not, so the next record starts at the right offset.
                        offset = offset + 2
                    End If
                    objWriter.WriteLine(side)
                Next record
            End If
        ElseIf (EvHeadData(6) And b6) = b6 Then
            'Immediate

            Dim evptr(25) As UInteger
            ' evptr stores the Eventdata index of each chained header, starting at element 1.
            ' Element 0 is set to &HE0 later so that the first hour's data begins at 32 + 224 =
            ' 256.
            Dim eventcount As Integer
            Dim nextevent As UInteger
            eventcount = 1
            nextevent = &H7F800000
            ' &H7F800000 + &HFF + &HFF00 + &HFF0000 = &H7FFFFFFF; the chain walk ends when the
            ' next chain value equals this.
            nextevent = nextevent + &HFF + &HFF00 + &HFF0000
            ' The values EAddr returns for header positions 24 and 28 act as the base and the
            ' first chain entry. Each chain value minus the base is used as an index into
            ' Eventdata.
            Dim eventstart As UInteger = EAddr(EvHeadData, 24)
            Dim x As UInteger = EAddr(EvHeadData, 28)
            Do Until x = nextevent
                side = ""
                ' x now indexes Eventdata. The walk stops when fewer than 32 bytes remain past x
                ' or when the byte at x is not &H80, so a broken chain ends the list instead of
                ' reading beyond the data.
                x -= eventstart
                If x > Eventdata.Count - 32 Then
                    Exit Do
                End If
                If Not Eventdata(CInt(x)) = &H80 Then
                    Exit Do
                End If
                ' Once all 26 slots are used, evptr grows by one element at a time, keeping the
                ' earlier entries.
                If eventcount > UBound(evptr) Then ReDim Preserve evptr(eventcount)
                evptr(eventcount) = x
                eventcount += 1
                ' Each chained header gives one row. It starts with a time from its bytes 14 and
                ' 15 with zero seconds. Then come three values whose byte pairs are passed higher
                ' index first, (9,8), (11,10) and (13,12), all scaled by the low-nibble unit code.
                side = CStr(Etime(Eventdata(CInt(x + 14)), Eventdata(CInt(x + 15)), 0))
                side = side & seperator & evalue(Eventdata(CInt(x + 9)), Eventdata(CInt(x + 8)), EvHeadData(12) And b0123)
                side = side & seperator & evalue(Eventdata(CInt(x + 11)), Eventdata(CInt(x + 10)), EvHeadData(12) And b0123)
                side = side & seperator & evalue(Eventdata(CInt(x + 13)), Eventdata(CInt(x + 12)), EvHeadData(12) And b0123)
                If (EvHeadData(6) And b5) = b5 Then ' Tran option
                    side = side & seperator
                    ' With b5 set, an empty column separates a second group. It holds a date from
                    ' bytes 21 to 23, a time from bytes 20, 19 and 18 in that order, and a value
                    ' from bytes 16 and 17 passed lower index first, using the high-nibble unit
                    ' code.
                    side = side & seperator & CStr(Edate(Eventdata(CInt(x + 21)), Eventdata(CInt(x + 22)), Eventdata(CInt(x + 23))))
                    side = side & seperator & CStr(Etime(Eventdata(CInt(x + 20)), Eventdata(CInt(x + 19)), Eventdata(CInt(x + 18))))
                    side = side & seperator & evalue(Eventdata(CInt(x + 16)), Eventdata(CInt(x + 17)), EvHeadData(12) And b4567)
                End If
                objWriter.WriteLine(side)
                ' The next chain value is read at index x + 28 of this header; the base is
                ' subtracted from it again at the top of the loop.
                x = EAddr(Eventdata, x + 28)
            Loop
            objWriter.WriteLine("")
            objWriter.WriteLine("")
            objWriter.WriteLine("VDV,X,Y,Z")
            Dim offset As Integer
            offset = 256

            Dim ravtime As Double = 30 ' rollingaverage setting not yet stored in 4114 memory
            ' eventtime starts at the event's start time. Each row takes its label before
            ' eventtime is advanced by ravtime, so the first row shows the start time itself.
            Dim eventtime As Date = CDate(Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21)))

            Dim numevents As Integer
            Dim eventstart1, eventend, framestart, frameend As Integer
            Dim yconvert1 As Single
            Dim counter As Integer
            Dim count3 As Int32
            Dim eventtim3 As Date

            ' Val(Hex(b)) reads a byte's hex digits as a decimal number, so &H23 gives 23. The
            ' export covers hours from byte 19 to byte 39, and byte 39 gets 24 added when bytes 16
            ' and 36 differ. A run from 22 to 01 the next day therefore covers hours 22 to 25.
            eventstart1 = CInt(Val(Hex(EvHeadData(19))))
            If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                eventend = CInt(Val(Hex(EvHeadData(39))))
            Else
                eventend = CInt(Val(Hex(EvHeadData(39))) + 24)
            End If
            eventcount = 0
            ' evptr(0) = &HE0 (224) puts the first hour at 32 + 224 = 256. Hour n then uses
            ' evptr(n), the n-th header found in the chain walk above, so that walk must run
            ' first.
            evptr(eventcount) = CUInt(&HE0)

            Do
                If eventstart1 = Val(Hex(EvHeadData(19))) Then
                    ' Only the start hour begins part-way through. framestart is 60 times byte 20
                    ' plus byte 21, so &H15 and &H30 give 930, leaving 3600 - 930 = 2670 seconds
                    ' in that hour.
                    framestart = CInt(60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21))))
                Else
                    framestart = 0
                End If
                If eventstart1 = eventend Then
                    ' In the final hour, frameend is 60 times byte 40 plus byte 41, minus
                    ' framestart. If the result is zero or less, nothing is left to write. This
                    ' layout then writes one row fewer than frameend / ravtime: 1200 seconds at 30
                    ' gives 39 rows.
                    frameend = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - framestart)
                    If frameend <= 0 Then
                        Exit Do
                    End If
                    numevents = CInt(frameend / ravtime - 1)
                Else
                    frameend = 3600 - framestart
                    ' CInt rounds to the nearest integer, with ties to even. So 2670 / 30 gives 89
                    ' rows, and 110 / 30 = 3.67 would give 4, where the Int used by the later
                    ' layouts gives 3.
                    numevents = CInt(frameend / ravtime)
                End If
                eventstart1 += 1
                ' offset is taken before eventcount moves on, so hour k reads the data 32 bytes
                ' past evptr(k).
                offset = CInt(32 + evptr(eventcount))
                eventcount += 1
                If numevents <= 0 Then
                    Exit Do
                End If
                ' A block that starts with &H80 &H01 where data is expected is reported through
                ' DisplayError with level 2, and the VDV block ends.
                If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H1) Then
                    DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                    Exit Do
                End If
                For counter = 1 To numevents
                    side = eventtime.ToString("HH:mm:ss")
                    eventtim3 = DateAdd(DateInterval.Second, ravtime, eventtime)
                    eventtime = eventtim3
                    If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H1) Then
                        ' Check for end of waveform marker respectively
                        DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & CStr(numevents), 2)
                        Exit Do
                    End If
                    For count3 = 1 To 3 ' L V T
                        ' This uses the same signed, high-byte-first conversion as the waveform;
                        ' the 0.001 factor turns a raw 1234 into 1.234.
                        yconvert1 = (32768 + 256 * Eventdata(offset) + Eventdata(offset + 1)) Mod 65536 - 32768
                        yconvert1 = CSng(yconvert1 * 0.001)      ' Divide by 1000 to get proper root n value. 
                        side = side & seperator & CStr(yconvert1)
                        offset = offset + 2
                    Next
                    If (EvHeadData(6) And b3) = b3 Then ' counter
                        If testmode = 1 Then
                            yconvert1 = 256 * Eventdata(offset) + Eventdata(offset + 1)
                            side = side & seperator & CStr(yconvert1)
                        End If
                        ' Counter bytes are consumed whenever b3 is set but printed only when
                        ' testmode is 1. That keeps each record at 6 bytes, or 8 with the counter.
                        offset = offset + 2
                    End If
                    objWriter.WriteLine(side)
                Next counter
            Loop While eventstart1 <= eventend

            'Tran traces
            If (EvHeadData(6) And b5) = b5 Then
                objWriter.WriteLine("")
                objWriter.WriteLine("")
                objWriter.WriteLine("Continuous,L,V,T")
                offset = 256

                Dim xconvert0, sterad As Single
                Dim twave As Integer
                ravtime = CSng(EvHeadData(13)) ' tran record period in seconds, != 0 if tran exist and acquiring
                ' sterad scales all three trace columns with the high-nibble unit code.
                sterad = CSng(evalue(0, 1, EvHeadData(12) And b4567)) ' set velc per bit
                eventtime = CDate(Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21)))
                eventstart1 = CInt(Val(Hex(EvHeadData(19))))
                If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                    eventend = CInt(Val(Hex(EvHeadData(39))))
                Else
                    If Not (EvHeadData(6) And &HFFFFFFFF) = 0 Then ' event trigger 5
                        eventend = CInt(Val(Hex(EvHeadData(39))) + 24)
                    Else
                        eventend = 24
                    End If
                End If
                eventcount = 0
                evptr(eventcount) = CUInt(&HE0)
                Do
                    If eventstart1 = Val(Hex(EvHeadData(19))) Then
                        framestart = CInt(60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21))))
                    Else
                        framestart = 0
                    End If
                    If eventstart1 = eventend Then
                        frameend = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - framestart)
                        If frameend <= 0 Then
                            Exit Do
                        End If
                        ' Byte 13 is used as a plain number of seconds, not read through
                        ' Val(Hex(...)). Int truncates, so 2670 or 2675 seconds at a period of 10
                        ' both give 267 rows.
                        numevents = CInt(Int(frameend / EvHeadData(13)))
                    Else
                        frameend = 3600 - framestart
                        numevents = CInt(Int(frameend / EvHeadData(13)))
                    End If
                    eventstart1 = eventstart1 + 1
                    offset = CInt(32 + evptr(eventcount))
                    If (EvHeadData(6) And b3) = b3 Then
                        ' 720 and 960 are 120 records of 6 or 8 bytes, the size of one hour of
                        ' 30-second VDV rows without or with the counter. The trace data read here
                        ' starts that many bytes past the hour's header.
                        offset = 960 + offset ' skip hourly header
                    Else
                        offset = 720 + offset
                    End If
                    eventcount = eventcount + 1
                    If numevents <= 0 Then
                        Exit Do
                    End If
                    If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H1) Then
                        DisplayError(CStr(eventtime) & " Export: Data Processing Error - Immediate Hour Block", 2)
                        Exit Do
                    End If
                    For twave = 1 To numevents
                        side = eventtime.ToString("HH:mm:ss")
                        eventtim3 = DateAdd(DateInterval.Second, ravtime, eventtime)
                        eventtime = eventtim3

                        If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H1) Then
                            ' Check for end of waveform marker respectively
                            If twave = numevents Then
                                ' A marker on an hour's last record does not stop the export.
                                ' offset steps back one record, 6 bytes or 8 with the counter, so
                                ' the row repeats the previous record's values. A marker anywhere
                                ' else is reported and ends the trace block.
                                offset = offset - 6
                                If (EvHeadData(6) And b3) = b3 Then ' counter
                                    offset = offset - 2
                                Else
                                End If
                            Else
                                DisplayError(CStr(eventtime) & " Export: Data Processing Error - Unexpected Hour Block at record " & CStr(numevents), 2)
                                Exit Do
                            End If
                        End If

                        For count3 = 1 To 3 ' X Y Z
                            xconvert0 = (32768 + 256 * Eventdata(offset) + Eventdata(offset + 1)) Mod 65536 - 32768
                            xconvert0 = xconvert0 * sterad
                            side = side & seperator & CStr(xconvert0)
                            offset = offset + 2
                        Next
                        If (EvHeadData(6) And b3) = b3 Then ' counter
                            If testmode = 1 Then
                                xconvert0 = 256 * Eventdata(offset) + Eventdata(offset + 1)
                                side = side & seperator & CStr(xconvert0)
                            End If
                            offset = offset + 2
                        End If
                        objWriter.WriteLine(side)
                    Next twave
                Loop While eventstart1 <= eventend
            End If
        ElseIf (EvHeadData(6) And b45) = b45 Then
            'Combination

            Dim evptr(25) As UInteger
            Dim eventcount As Integer
            Dim nextevent As UInteger
            eventcount = 1
            nextevent = &H7F800000
            nextevent = nextevent + &HFF + &HFF00 + &HFF0000
            Dim eventstart As UInteger = EAddr(EvHeadData, 24)
            Dim x As UInteger = EAddr(EvHeadData, 28)
            Do Until x = nextevent
                side = ""
                x -= eventstart
                If x > Eventdata.Count - 32 Then
                    Exit Do
                End If
                If Not Eventdata(CInt(x)) = &H80 Then
                    Exit Do
                End If
                If eventcount > UBound(evptr) Then ReDim Preserve evptr(eventcount)
                evptr(eventcount) = x
                eventcount += 1
                ' This chain walk matches the immediate one. Each row holds only a date, time and
                ' value from bytes 21 to 23, 20 to 18 and 16 to 17, using the high-nibble unit
                ' code, and begins with an empty column.
                side = side & seperator & CStr(Edate(Eventdata(CInt(x + 21)), Eventdata(CInt(x + 22)), Eventdata(CInt(x + 23))))
                side = side & seperator & CStr(Etime(Eventdata(CInt(x + 20)), Eventdata(CInt(x + 19)), Eventdata(CInt(x + 18))))
                side = side & seperator & evalue(Eventdata(CInt(x + 16)), Eventdata(CInt(x + 17)), EvHeadData(12) And b4567)
                objWriter.WriteLine(side)
                x = EAddr(Eventdata, x + 28)
            Loop
            ' These headers follow the chain rows directly, with no blank line between them.
            objWriter.WriteLine("Continuous,,CH B")
            objWriter.WriteLine(",L,V,T")
            Dim offset As Integer
            offset = 256

            Dim yconvert1, interval As Single
            Dim ravtime As Double
            Dim eventtime As Date
            Dim eventtim3 As Date
            Dim numevents As Integer
            Dim eventstart1, eventend, framestart, frameend As Integer
            Dim counter, count3 As Integer

            ' interval, from the high nibble of byte 12 (channel B, as the labels and
            ' peaks above), scales all three trace columns.
            interval = CSng(evalue(0, 1, EvHeadData(12) And b4567))
            ' set tran sample interval value

            ravtime = CSng(EvHeadData(13))
            ' set tran sample rate value

            eventtime = CDate(Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21)))

            eventstart1 = CInt(Val(Hex(EvHeadData(19))))
            If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                eventend = CInt(Val(Hex(EvHeadData(39))))
            Else
                ' As in the immediate branch, a date change adds 24 to the end hour.
                eventend = CInt(Val(Hex(EvHeadData(39))) + 24)
            End If
            eventcount = 0
            ' 224 is the same &HE0 start used by the immediate layout, giving 256 for the first
            ' hour.
            evptr(eventcount) = 224
            Do
                If eventstart1 = Val(Hex(EvHeadData(19))) Then
                    framestart = CInt(60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21))))
                Else
                    framestart = 0
                End If
                If eventstart1 = eventend Then
                    frameend = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - framestart)
                    If frameend <= 0 Then
                        Exit Do
                    End If
                    numevents = CInt(Int(frameend / EvHeadData(13)))
                Else
                    frameend = 3600 - framestart
                    numevents = CInt(Int(frameend / EvHeadData(13)))
                End If
                eventstart1 = eventstart1 + 1
                ' eventstart1 has already moved to the next hour at this point. So when that next
                ' hour is the last, the current hour is trimmed: an end of &H00 &H05 gives 5
                ' seconds, below a period of 10, and one row is dropped.
                If eventstart1 = eventend Then
                    Dim savestrad As Integer = 0
                    savestrad = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))))
                    If savestrad < ravtime Then
                        numevents = numevents - 1 ' last record of last hour is not complete
                    End If
                End If
                ' Unlike the immediate trace block, no hourly VDV block is skipped; the data
                ' starts 32 bytes past each header.
                offset = CInt(32 + evptr(eventcount))
                eventcount = eventcount + 1
                If numevents <= 0 Then
                    Exit Do
                End If
                If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H1) Then
                    DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                    Exit Do
                End If
                For counter = 1 To numevents
                    ' The time of day (also after midnight) in the current culture's long time
                    ' format, unlike the HH:mm:ss used for immediate events.
                    side = eventtime.ToString("T")
                    eventtim3 = DateAdd(DateInterval.Second, ravtime, eventtime)
                    eventtime = eventtim3
                    If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H1) Then
                        ' Check for end of waveform marker respectively
                        DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & CStr(numevents), 2)
                        Exit Do
                    End If
                    For count3 = 1 To 3 ' L V T
                        ' interval scales all three columns; the counter bytes follow them in each
                        ' record when b3 is set.
                        yconvert1 = (32768 + 256 * Eventdata(offset) + Eventdata(offset + 1)) Mod 65536 - 32768
                        yconvert1 = yconvert1 * interval
                        side = side & seperator & CStr(yconvert1)
                        offset = offset + 2
                    Next
                    If (EvHeadData(6) And b3) = b3 Then ' counter
                        If testmode = 1 Then
                            yconvert1 = 256 * Eventdata(offset) + Eventdata(offset + 1)
                            side = side & seperator & CStr(yconvert1)
                        End If
                        offset = offset + 2
                    End If
                    objWriter.WriteLine(side)
                Next counter
            Loop While eventstart1 <= eventend

        ElseIf (EvHeadData(6) And b5) = b5 Then
            ' Continuous

            Dim evptr(25) As UInteger           ' Tran headers
            Dim eventcount As Integer           ' General usage variables
            Dim nextevent As UInteger
            Dim x As UInteger
            Dim eventstart As UInteger

            eventcount = 1
            nextevent = &H7F800000
            nextevent = nextevent + &HFF + &HFF00 + &HFF0000
            eventstart = EAddr(EvHeadData, 24)
            x = EAddr(EvHeadData, 28)
            Do Until x = nextevent

                side = ""
                x -= eventstart
                If x > Eventdata.Count - 32 Then
                    Exit Do
                End If
                If Not Eventdata(CInt(x)) = &H80 Then
                    Exit Do
                End If
                If eventcount > UBound(evptr) Then ReDim Preserve evptr(eventcount)
                evptr(eventcount) = x
                eventcount += 1
                ' Rows start with an empty column. Then come a date from bytes 13 to 15, a time
                ' from bytes 12, 11 and 10, and a low-nibble value from bytes 8 and 9. For the b57
                ' pattern, a second date, time and high-nibble value follow from the same
                ' positions the combination layout uses.
                side = side & seperator & CStr(Edate(Eventdata(CInt(x + 13)), Eventdata(CInt(x + 14)), Eventdata(CInt(x + 15))))
                side = side & seperator & CStr(Etime(Eventdata(CInt(x + 12)), Eventdata(CInt(x + 11)), Eventdata(CInt(x + 10))))
                side = side & seperator & evalue(Eventdata(CInt(x + 8)), Eventdata(CInt(x + 9)), EvHeadData(12) And b0123)

                If (EvHeadData(6) And b4567) = b57 Then ' pre average and average traces 
                    side = side & seperator & CStr(Edate(Eventdata(CInt(x + 21)), Eventdata(CInt(x + 22)), Eventdata(CInt(x + 23))))
                    side = side & seperator & CStr(Etime(Eventdata(CInt(x + 20)), Eventdata(CInt(x + 19)), Eventdata(CInt(x + 18))))
                    side = side & seperator & evalue(Eventdata(CInt(x + 16)), Eventdata(CInt(x + 17)), EvHeadData(12) And b4567)
                End If
                objWriter.WriteLine(side)
                x = EAddr(Eventdata, x + 28)
            Loop

            ' The b57 pattern adds a CH B group, and each record then carries six samples instead
            ' of three.
            If (EvHeadData(6) And b4567) = b57 Then
                objWriter.WriteLine("Continuous,,CH A,,,CH B")
                objWriter.WriteLine(",L,V,T,L,V,T")
            Else
                objWriter.WriteLine("Continuous,,CH A")
                objWriter.WriteLine(",L,V,T")
            End If
            Dim offset As Integer
            offset = 256

            Dim yconvert1, xsterad, interval As Single
            Dim ravtime As Double
            Dim eventtime As Date
            Dim eventtim3 As Date
            Dim numevents As Integer
            Dim eventstart1, eventend, framestart, frameend As Integer
            Dim twave, count3 As Integer
            ' interval, from the low nibble, scales the CH A columns. xsterad, from the high
            ' nibble, scales the CH B columns, which are read only for b57.
            interval = CSng(evalue(0, 1, EvHeadData(12) And b0123)) ' set tran sample interval value
            xsterad = CSng(evalue(0, 1, EvHeadData(12) And b4567))
            ravtime = CSng(EvHeadData(13)) ' tran record period in seconds
            eventtime = CDate(Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21)))
            eventstart1 = CInt(Val(Hex(EvHeadData(19))))


            If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then ' correct pre average display
                eventend = CInt(Val(Hex(EvHeadData(39))))
            Else
                eventend = CInt(Val(Hex(EvHeadData(39))) + 24)
            End If

            eventcount = 0 ' Tran header counter
            ' As in the other layouts, 32 + &HE0 = 256 is where the first hour starts, and later
            ' hours use the chain headers from evptr(1) on.
            evptr(eventcount) = CUInt(&HE0) ' Summing variable

            Do

                If eventstart1 = Val(Hex(EvHeadData(19))) Then ' Allows for the correct frame start time
                    framestart = CInt(60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21))))
                Else
                    framestart = 0
                End If
                If eventstart1 = eventend Then
                    frameend = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - framestart)
                    If frameend <= 0 Then
                        Exit Do
                    End If
                    numevents = CInt(Int(frameend / EvHeadData(13)))
                Else
                    frameend = 3600 - framestart
                    numevents = CInt(Int(frameend / EvHeadData(13)))
                End If

                eventstart1 = eventstart1 + 1
                ' This is the same trimming as in the combination layout. When the next hour is
                ' the last and its end time in seconds is below ravtime, the current hour loses
                ' its final row.
                If eventstart1 = eventend Then
                    Dim savestrad As Integer = 0
                    savestrad = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))))
                    If savestrad < ravtime Then
                        numevents = numevents - 1 ' last record of last hour is not complete
                    End If
                End If

                offset = CInt(32 + evptr(eventcount)) ' First offset for waveform data of hour one
                eventcount = eventcount + 1

                If numevents <= 0 Then
                    Exit Do
                End If
                ' Only a marker at the very start of an hour's data is reported as an immediate
                ' hour block; one met inside the loop is reported with the record count.
                If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H1) Then
                    DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                    Exit Do
                End If

                For twave = 1 To numevents
                    side = eventtime.ToString("T")
                    eventtim3 = DateAdd(DateInterval.Second, ravtime, eventtime)
                    eventtime = eventtim3

                    If (Eventdata(offset) = &H80) And (Eventdata(offset + 1) = &H1) Then
                        ' Check for end of waveform marker respectively
                        DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & CStr(numevents), 2)
                        Exit Do
                    End If

                    For count3 = 1 To 3 ' L V T
                        yconvert1 = (32768 + 256 * Eventdata(offset) + Eventdata(offset + 1)) Mod 65536 - 32768
                        yconvert1 = yconvert1 * interval
                        side = side & seperator & CStr(yconvert1)
                        offset = offset + 2
                    Next
                    ' For b57 the CH B samples follow in each record, making a record 12 bytes, or
                    ' 14 with the counter.
                    If (EvHeadData(6) And b4567) = b57 Then ' pre average and average traces 
                        For count3 = 1 To 3
                            yconvert1 = (32768 + 256 * Eventdata(offset) + Eventdata(offset + 1)) Mod 65536 - 32768
                            yconvert1 = yconvert1 * xsterad
                            side = side & seperator & CStr(yconvert1)
                            offset = offset + 2
                        Next
                    End If
                    If (EvHeadData(6) And b3) = b3 Then ' counter
                        If testmode = 1 Then
                            yconvert1 = 256 * Eventdata(offset) + Eventdata(offset + 1)
                            side = side & seperator & CStr(yconvert1)
                        End If
                        offset = offset + 2
                    End If
                    objWriter.WriteLine(side)
                Next twave

                ' A blank line ends each hour's rows here, which the other hour-based layouts do
                ' not write.
                objWriter.WriteLine("")

            Loop While eventstart1 <= eventend

        End If
        ' Close runs after every branch, including the early Exit Do and Exit For paths, and the
        ' rows written so far stay in the file.
        objWriter.Close()
    End Sub


End Class
