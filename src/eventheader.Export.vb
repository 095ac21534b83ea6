' Writes one recorded event, held in the header bytes Util1.EvHeadData and the body bytes
' Eventdata, out as comma-separated text. Header rows and an optional GPS row come first. Bits of
' header byte 6 then choose the body layout: a waveform of signed 16-bit samples, a per-hour
' summary followed by timed records for one channel or for two, or VDV totals with per-hour and
' cumulative values. Every hour-based layout first walks a chain of 32-byte hour blocks and stores
' their offsets in Event_block, then replays the records hour by hour from those offsets, so the
' walk must run before the record pass. A VDV event that also carries b5 gets a second file whose
' name ends in a.csv, with its own header and channel B records.
Imports System.IO
Partial Public Class eventheader
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' fnfilename is untyped and is used as the target path, and any existing file there is
    ''' overwritten. Everything is read from Util1.EvHeadData and Eventdata, which must already hold
    ''' the event. Data problems are reported through Util1.DisplayError or a message box, and the
    ''' export stops at that point.
    ''' </summary>
    Private Sub ExportEvent(ByVal fnfilename)
        ' Local flag that works with Util1.testmode to decide whether the waveform counter column
        ' and its values are written.
        Dim write_initial_data As Integer
        Dim comma As String = ","
        write_initial_data = 0
        Util1.DisplayError("", 0)
        Dim MyFile As System.IO.StreamWriter
        Dim s As String = "V9000"
        ' WriteAllText with append False cuts any existing file down to the text V9000 with no
        ' line end. The append writer opened next continues on that same line, so the first header
        ' row, which begins with a comma, completes it as V9000,<value>.
        My.Computer.FileSystem.WriteAllText(fnfilename, s, False)
        MyFile = My.Computer.FileSystem.OpenTextFileWriter(fnfilename, True)
        Dim ss As String = ""
        Dim temp As String = ""
        Dim waveform As Short
        Dim k As Integer
        Dim sx As String
        Dim cLen As Integer

        Select Case (Util1.EvHeadData(6) And b4567)
            Case b4, b5, b6, b47, b57, b457, b567
        End Select

        'HEADER
        For k = 1 To 8
            Select Case k
                Case 1
                    s = ""
                    ' Bytes 4 and 5 form a 16-bit number with the low byte first: 0x34 and 0x12
                    ' give 52 + 256 × 18 = 4660. Bytes 2 and 3 are read the same way for the event
                    ' number.
                    s = s + comma + CStr(Util1.EvHeadData(4) + 256 * Util1.EvHeadData(5))
                Case 2
                    s = "Event No."
                    s = s + comma + CStr(Util1.EvHeadData(2) + 256 * Util1.EvHeadData(3))
                Case 3
                    s = "Event Type"
                    s = s + comma & Util1.Etype(Util1.EvHeadData(6))
                Case 4
                    s = "Units" + comma
                    ' EUnits is given the row built so far plus channel A's unit code (byte 12
                    ' masked by b0123), and its result replaces s.
                    s = Util1.EUnits(s, Util1.EvHeadData(12) And b0123)

                    ' A second unit is added only when byte 6 has b7 set and its b4567 field is
                    ' not b457. For b457, the waveform pass reads past channel B's words without
                    ' writing them.
                    If ((Util1.EvHeadData(6) And b7) <> 0) Then
                        If ((Util1.EvHeadData(6) And b4567) <> b457) Then
                            s = s + comma
                            s = Util1.EUnits(s, Util1.EvHeadData(12) And b4567)
                        End If
                    End If
                Case 5
                    s = "Start Date"
                    s = s + comma & Util1.Edate(Util1.EvHeadData(16), Util1.EvHeadData(17), Util1.EvHeadData(18))
                Case 6
                    s = "Start Time"
                    s = s + comma & Util1.Etime(Util1.EvHeadData(19), Util1.EvHeadData(20), Util1.EvHeadData(21))
                Case 7
                    s = ""
                    ' Event types with no b56 bit leave s empty, and the test after the Select
                    ' then skips the row instead of writing a bare line.
                    If ((Util1.EvHeadData(6) And b56) <> 0) Then
                        s = "End Time"
                        s = s + comma & Util1.Etime(Util1.EvHeadData(39), Util1.EvHeadData(40), Util1.EvHeadData(41))
                    End If
                Case 8
                    sx = ""
                    ' A 255 in byte 64 marks no location. Otherwise bytes 64 to 79 each pass
                    ' through Chr, padding included, so the field is always 16 characters long.
                    If (Util1.EvHeadData(64) <> 255) Then
                        For cLen = 64 To 79
                            sx += Chr(Util1.EvHeadData(cLen))
                        Next
                    End If
                    s = "Location"
                    s = s + comma + sx
            End Select

            If (s <> "") Then
                MyFile.WriteLine(s)
            End If
        Next
        MyFile.WriteLine("")
        'GPS LOCATION
        If (Util1.EvHeadData(192) <> 255) Then
            If ((Util1.EvHeadData(192) And b3) = b3) Then
                s = "GPS" + comma
                ' The hemisphere letters from eGPS become signs: S makes the latitude negative and
                ' W makes the longitude negative. llsplit is given 2 for the latitude and 3 for
                ' the longitude.
                If (Util1.eGPS("ns") = "S") Then s += "-"
                s = s & Util1.llsplit(Util1.eGPS("lat"), 2) & comma
                If (Util1.eGPS("we") = "W") Then s += "-"
                s = s & Util1.llsplit(Util1.eGPS("long"), 3)
                MyFile.WriteLine(s)
            End If
            MyFile.WriteLine("")
        End If

        waveform = 0
        ' Only the b4, b47 and b457 values of the b4567 field take the waveform path. Every other
        ' type falls through to the hour-based layouts in the Else.
        Select Case (Util1.EvHeadData(6) And b4567)
            Case b4, b47, b457
                waveform = 1
        End Select
        If (waveform = 1) Then
            If ((Util1.EvHeadData(6) And b4) = b4) Then
                Dim bh, bv As String
                Dim num_chan, Records_per_Block, Record_Start, samp, axis, axis2 As Integer
                Dim testval As Single
                bh = "time"
                bv = "seconds"
                ' The second header row, "seconds,L,V,T", lines up with the data rows, which put
                ' the axis values straight after the time. The "Channel A" label in the first row
                ' sits over the V column.
                bh = bh + comma + comma + "Channel A" + comma
                bv = bv + comma + "L" + comma + "V" + comma + "T"

                ' Only b47 gets a Channel B label. A b457 record also stores channel B words, but
                ' the sample loop steps over them without writing them.
                If ((Util1.EvHeadData(6) And b4567) = b47) Then
                    bh = bh + comma + comma + "Channel B" + comma
                    bv = bv + comma + "L" + comma + "V" + comma + "T"
                End If

                If ((Util1.EvHeadData(6) And b2) = b2) Then
                    bh = bh + comma + "Air OP"
                    bv = bv + comma + "Pa"
                End If
                ' The counter column is labelled only when testmode is 1 and write_initial_data is
                ' 1. These are the same two conditions that write its value in the loop, so the
                ' header and the rows stay aligned.
                If ((Util1.EvHeadData(6) And b3) = b3) Then
                    If (Util1.testmode = 1) Then
                        If (write_initial_data = 1) Then
                            bh = bh + comma + "reading"
                            bv = bv + comma + "counter"
                        End If
                    End If
                End If
                MyFile.WriteLine(bh)
                MyFile.WriteLine(bv)

                num_chan = CInt(Util1.EChanCount(Util1.EvHeadData(6)))
                ' Bytes 32–33 count 256-byte blocks. The first block is skipped, hence the
                ' minus one and Record_Start = 256. Example: 11 blocks and 4 channels give 10
                ' × 256 / 8 = 320 records. A part record left at the end is not counted.
                Records_per_Block = (Util1.EvHeadData(32) + 256 * Util1.EvHeadData(33) - 1) * &H100 \ (num_chan * 2)
                ' The first sample record begins at byte 256. Record_Start then moves two bytes
                ' for each word read and is never reset in this loop, so records are read back to
                ' back.
                Record_Start = 256
                Dim V1, V2 As Single
                ' The value evalue returns for the byte pair 0 and 1 is the factor each raw count
                ' is multiplied by. One factor uses channel A's unit code and one uses channel
                ' B's.
                V1 = Util1.evalue(0, 1, Util1.EvHeadData(12) And b0123)
                V2 = Util1.evalue(0, 1, Util1.EvHeadData(12) And b4567)

                For samp = 0 To Records_per_Block - 1
                    ' The time column grows by 0.001 per record using floating division, so record
                    ' 1500 gives 1.5.
                    s = CStr(samp / 1000)
                    ' A record that starts with &H80 followed by 2 ends the sample output with a
                    ' message box. The partial row is not written, but the blank line and Close
                    ' still run.
                    If Eventdata(Record_Start) = &H80 And Eventdata(Record_Start + 1) = 2 Then
                        MsgBox("Unexpected end marker at record " & samp, MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2, Nothing)
                        Exit For
                    End If
                    For axis = 1 To 3
                        ' The two bytes are read high byte first and turned into a signed 16-bit
                        ' value. FF FE gives (&H8000 + &HFFFE) Mod &H10000 - &H8000 = &H7FFE -
                        ' &H8000 = -2, while 00 05 gives 5. Every signed sample in this method
                        ' uses this same expression.
                        testval = (&H8000 + 256 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)) Mod &H10000 - &H8000
                        testval = testval * V1
                        s = s & comma & testval
                        Record_Start = Record_Start + 2
                    Next
                    ' For b457 the three channel B words are still stepped over, so later words
                    ' stay aligned. No values are written for them, which matches the header that
                    ' lists no Channel B.
                    If ((Util1.EvHeadData(6) And b4567) = b47 Or (Util1.EvHeadData(6) And b4567) = b457) Then
                        For axis2 = 1 To 3
                            testval = (&H8000 + 256 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)) Mod &H10000 - &H8000
                            If ((Util1.EvHeadData(6) And b4567) <> b457) Then
                                testval = testval * V2
                                s = s & comma & testval
                            End If
                            Record_Start = Record_Start + 2
                        Next
                    End If
                    ' A b2 event has one more signed word per record, scaled by 0.1 for the Pa
                    ' column.
                    If ((Util1.EvHeadData(6) And b2) = b2) Then
                        testval = (&H8000 + 256 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)) Mod &H10000 - &H8000
                        testval = testval * 0.1
                        s = s & comma & testval
                        Record_Start = Record_Start + 2
                    End If
                    ' Whenever b3 is set the counter word takes two bytes, even if it is not
                    ' written, because leaving out the advance would shift every later record. The
                    ' counter is read unsigned, so 01 02 gives 258.
                    If ((Util1.EvHeadData(6) And b3) = b3) Then
                        If (Util1.testmode = 1) Then
                            testval = &H100 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)
                            If (write_initial_data = 1) Then
                                s = s & comma & testval
                            End If
                        End If
                        Record_Start = Record_Start + 2
                    End If

                    MyFile.WriteLine(s)
                Next
            End If
            MyFile.WriteLine("")
        Else
            ' A b45 event holds one channel. Its output is one summary row per hour block,
            ' followed by timed records, all using channel B's unit code.
            If ((Util1.EvHeadData(6) And b45) = b45) Then
                s = Util1.EUnits("Date,Max Event Time,Cont.", Util1.EvHeadData(12) And b4567)
                MyFile.WriteLine(s)

                ' Bounds 0 to 25 give 26 slots. Index 0 holds the offset for the first hour, and
                ' the walk fills the array from index 1.
                Dim Event_block(25) As UInteger
                Dim Hour_block_start As Integer
                Dim end_addr, Event_block_start, end_addr_1 As UInteger
                Hour_block_start = 1                        'start for the output
                ' The chain-end value is &H7F800000 + &HFFFFFF = &H807FFFFF. Each raw address is
                ' compared with it before it is turned into an offset.
                end_addr = &H7F800000
                end_addr = end_addr + &HFF + &HFF00 + &HFF0000
                ' Header bytes 24 and 28 give a base address and the first hour block's address.
                ' Subtracting the base turns an address into an index into Eventdata. Bytes 28
                ' onward inside each block hold the address of the next block, which makes a
                ' linked chain.
                Event_block_start = Util1.EAddr(Util1.EvHeadData, 24)
                end_addr_1 = Util1.EAddr(Util1.EvHeadData, 28)
                While (end_addr_1 <> end_addr)
                    s = ""
                    end_addr_1 = end_addr_1 - Event_block_start
                    ' Stops on a 32-byte block that does not lie wholly in the data or does not
                    ' begin with &H80, so a broken chain ends the summary.
                    If end_addr_1 > Eventdata.Count - 32 Then Exit While
                    If (Eventdata(end_addr_1) <> &H80) Then Exit While
                    ' Event_block(1) on keep the hour-block offsets for the record pass below,
                    ' the array growing for a recording of more than 25 hours. Index 0 is set
                    ' there.
                    If Hour_block_start > UBound(Event_block) Then ReDim Preserve Event_block(Hour_block_start)
                    Event_block(Hour_block_start) = end_addr_1
                    Hour_block_start = Hour_block_start + 1
                    ' In each hour block, bytes 21 to 23 give the date, bytes 20, 19 and 18 give
                    ' the time in reverse order, and bytes 16 and 17 give the maximum, read with
                    ' channel B's unit code.
                    s = s + comma & Util1.Edate(Eventdata(end_addr_1 + 21), Eventdata(end_addr_1 + 22), Eventdata(end_addr_1 + 23))
                    'AXIS DATA TIME
                    s = s + comma & Util1.Etime(Eventdata(end_addr_1 + 20), Eventdata(end_addr_1 + 19), Eventdata(end_addr_1 + 18))
                    s = s + comma & Util1.evalue(Eventdata(end_addr_1 + 16), Eventdata(end_addr_1 + 17), Util1.EvHeadData(12) And b4567)
                    MyFile.WriteLine(s)
                    ' The next address is read here and tested against the chain-end value at the
                    ' top of the loop, before it is turned into an offset and checked again.
                    end_addr_1 = Util1.EAddr(Eventdata, end_addr_1 + 28)
                End While
                MyFile.WriteLine("")
                s = Util1.EUnits(",,Cont.", Util1.EvHeadData(12) And b4567)
                MyFile.WriteLine(s)
                MyFile.WriteLine(",L,V,T")

                Dim Record_Start, Max_Hour_Event_Time, Max_Hour_Event_Time2, Records_per_Block, time_stamp_diff, seconds_last_block, j, axis As Integer
                Dim sample_time As Double
                Dim temp_V As Single
                Record_Start = 256
                Dim V As Single
                ' The records are channel B's, as are the labels and hour maxima above.
                V = Util1.evalue(0, 1, Util1.EvHeadData(12) And b4567)
                ' Byte 13 is the spacing between records in seconds. The record counts below
                ' divide by it, so it must not be zero.
                sample_time = Util1.EvHeadData(13)
                Dim date_stm_temp As DateTime
                ' date_stm_temp starts at the event's start time and moves forward by sample_time
                ' after each row, which gives each row its clock value.
                date_stm_temp = Util1.Etime(Util1.EvHeadData(19), Util1.EvHeadData(20), Util1.EvHeadData(21))
                ' Val(Hex(...)) reads a byte's hex digits as a decimal number, so &H14 becomes
                ' "14" and then 14. A digit from A to F stops Val, so &H1A gives 1. Hours are
                ' counted this way in every layout.
                Max_Hour_Event_Time = CInt(Val(Hex(Util1.EvHeadData(19))))
                ' When bytes 16 and 36 match, the walk ends at the hour in byte 39. Otherwise
                ' the event ends on the next day, so 24 is added: an end hour of 02 gives 26.
                If (Val(Hex(Util1.EvHeadData(16))) = Val(Hex(Util1.EvHeadData(36)))) Then
                    Max_Hour_Event_Time2 = CInt(Val(Hex(Util1.EvHeadData(39))))       ' At the beginning of the event
                Else
                    Max_Hour_Event_Time2 = CInt(Val(Hex(Util1.EvHeadData(39))) + 24)
                End If
                Hour_block_start = 0
                ' Offset &HE0 makes the first hour's data start at &HE0 + &H20 = 256, the same
                ' place the waveform layout starts. Each later hour starts 32 bytes past its hour
                ' block.
                Event_block(Hour_block_start) = &HE0
                Do
                    ' Example with start 10:15:30, end 12:05:00 and byte 13 = 2. Hour 10 leaves
                    ' 3600 - 930 = 2670 s, giving 1335 records. Hour 11 gives 1800. Hour 12 is the
                    ' last hour and gives (300 - 0) / 2 = 150. Only the starting hour subtracts
                    ' its own minutes and seconds.
                    If (Max_Hour_Event_Time = Val(Hex(Util1.EvHeadData(19)))) Then
                        time_stamp_diff = CInt(60 * Val(Hex(Util1.EvHeadData(20))) + Val(Hex(Util1.EvHeadData(21))))
                    Else
                        time_stamp_diff = 0
                    End If
                    ' When start and end fall in the same hour, both subtractions apply: 10:15:30
                    ' to 10:20:00 gives 1200 - 930 = 270 s. A span of zero or less stops the
                    ' record output.
                    If (Max_Hour_Event_Time = Max_Hour_Event_Time2) Then
                        'put the time stamp in seconds
                        time_stamp_diff = CInt(60 * Val(Hex(Util1.EvHeadData(40))) + Val(Hex(Util1.EvHeadData(41))) - time_stamp_diff)
                        If (time_stamp_diff <= 0) Then Exit Do
                        Records_per_Block = CInt(Int(time_stamp_diff / Util1.EvHeadData(13)))
                    Else
                        time_stamp_diff = 3600 - time_stamp_diff
                        Records_per_Block = CInt(Int(time_stamp_diff / Util1.EvHeadData(13)))
                    End If

                    Max_Hour_Event_Time = Max_Hour_Event_Time + 1
                    ' This runs when the hour just counted is the one before the last. If the end
                    ' falls less than one sample into the last hour, this hour loses a record: an
                    ' end of 12:00:01 with byte 13 = 2 cuts hour 11 to 1799. Hour 12 then gives
                    ' Int(1 / 2) = 0, which stops the loop.
                    If (Max_Hour_Event_Time = Max_Hour_Event_Time2) Then
                        seconds_last_block = 0
                        seconds_last_block = CInt(60 * Val(Hex(Util1.EvHeadData(40))) + Val(Hex(Util1.EvHeadData(41))))
                        If (seconds_last_block < sample_time) Then
                            Records_per_Block = Records_per_Block - 1
                        End If
                    End If
                    ' The slot is read before the index moves on, so pass n uses the offset stored
                    ' n-th in Event_block, with pass 0 using the &HE0 entry.
                    Record_Start = CInt(&H20 + Event_block(Hour_block_start))

                    Hour_block_start = Hour_block_start + 1
                    If (Records_per_Block <= 0) Then Exit Do
                    ' If &H80 followed by 1 sits where data should start, it is taken as an hour
                    ' block, so this hour has no records and the export stops with an error.
                    If (Eventdata(Record_Start) = &H80 And Eventdata(Record_Start + 1) = 1) Then
                        Util1.DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                        Exit Do
                    End If

                    For j = 1 To Records_per_Block
                        ' Each row is stamped with the time of day (also after midnight) before
                        ' the time is advanced, so the first row carries the start time.
                        s = date_stm_temp.ToString("T")
                        date_stm_temp = DateAdd(DateInterval.Second, sample_time, date_stm_temp)
                        ' The same marker in the middle of an hour ends all remaining record
                        ' output, not just this hour's.
                        If (Eventdata(Record_Start) = &H80 And Eventdata(Record_Start + 1) = 1) Then
                            Util1.DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & Records_per_Block, 2)
                            Exit Do
                        End If

                        For axis = 1 To 3
                            temp_V = (&H8000 + 256 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)) Mod &H10000 - &H8000
                            temp_V = temp_V * V
                            s = s & comma & temp_V
                            Record_Start = Record_Start + 2
                        Next
                        ' As in the waveform loop, the counter word is stepped over whenever b3 is
                        ' set. Here its value is written whenever testmode is 1, with no
                        ' write_initial_data test.
                        If ((Util1.EvHeadData(6) And b3) = b3) Then
                            If (Util1.testmode = 1) Then
                                temp_V = &H100 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)
                                s = s & comma & temp_V
                            End If
                            Record_Start = Record_Start + 2
                        End If
                        MyFile.WriteLine(s)
                    Next
                Loop While (Max_Hour_Event_Time <= Max_Hour_Event_Time2)
            ElseIf ((Util1.EvHeadData(6) And b456) = b5) Then
                ' A b57 event holds two channels side by side, with channel A's unit code on the
                ' first group and channel B's on the second. Other types in this branch hold only
                ' channel A.
                If ((Util1.EvHeadData(6) And b4567) = b57) Then                       'airblast
                    s = Util1.EUnits("Date,Max Event Time,Cont. A", Util1.EvHeadData(12) And b0123) & Util1.EUnits("Date,Max Event Time,Cont. B", Util1.EvHeadData(12) And b4567)
                    MyFile.WriteLine(s)
                Else
                    s = Util1.EUnits("Date,Max Event Time,Cont.", Util1.EvHeadData(12) And b0123)
                    MyFile.WriteLine(s)
                End If

                ' This is the same hour-block walk as the single-channel summary. Channel A's
                ' date, time and maximum sit at bytes 13 to 15, 12 to 10, and 8 to 9 of each
                ' block, and channel B's sit at the same bytes the b45 layout uses.
                Dim Event_block(25) As UInteger
                Dim Hour_block_start As Integer
                Dim end_addr, Event_block_start, end_addr_1 As UInteger
                Hour_block_start = 1                        'start for the output
                end_addr = &H7F800000
                end_addr = end_addr + &HFF + &HFF00 + &HFF0000
                Event_block_start = Util1.EAddr(Util1.EvHeadData, 24)
                end_addr_1 = Util1.EAddr(Util1.EvHeadData, 28)
                While (end_addr_1 <> end_addr)
                    s = ""
                    end_addr_1 = end_addr_1 - Event_block_start
                    If end_addr_1 > Eventdata.Count - 32 Then Exit While
                    If (Eventdata(end_addr_1) <> &H80) Then Exit While
                    If Hour_block_start > UBound(Event_block) Then ReDim Preserve Event_block(Hour_block_start)
                    Event_block(Hour_block_start) = end_addr_1
                    Hour_block_start = Hour_block_start + 1
                    s = s + comma & Util1.Edate(Eventdata(end_addr_1 + 13), Eventdata(end_addr_1 + 14), Eventdata(end_addr_1 + 15))
                    'AXIS DATA TIME
                    s = s + comma & Util1.Etime(Eventdata(end_addr_1 + 12), Eventdata(end_addr_1 + 11), Eventdata(end_addr_1 + 10))
                    s = s + comma & Util1.evalue(Eventdata(end_addr_1 + 8), Eventdata(end_addr_1 + 9), Util1.EvHeadData(12) And b0123)

                    If ((Util1.EvHeadData(6) And b4567) = b57) Then
                        s = s + comma & Util1.Edate(Eventdata(end_addr_1 + 21), Eventdata(end_addr_1 + 22), Eventdata(end_addr_1 + 23))
                        'AXIS DATA TIME
                        s = s + comma & Util1.Etime(Eventdata(end_addr_1 + 20), Eventdata(end_addr_1 + 19), Eventdata(end_addr_1 + 18))
                        s = s + comma & Util1.evalue(Eventdata(end_addr_1 + 16), Eventdata(end_addr_1 + 17), Util1.EvHeadData(12) And b4567)
                    End If
                    MyFile.WriteLine(s)
                    end_addr_1 = Util1.EAddr(Eventdata, end_addr_1 + 28)
                End While
                MyFile.WriteLine("")
                If ((Util1.EvHeadData(6) And b4567) = b57) Then                   'airblast
                    s = Util1.EUnits(",,Cont. A", Util1.EvHeadData(12) And b0123) & Util1.EUnits(",,,Cont. B", Util1.EvHeadData(12) And b4567)
                    MyFile.WriteLine(s)
                    ' Only one L,V,T label row is written, even when two channels follow.
                    MyFile.WriteLine(",L,V,T")
                Else
                    s = Util1.EUnits(",,Cont.", Util1.EvHeadData(12) And b0123)
                    MyFile.WriteLine(s)
                    MyFile.WriteLine(",L,V,T")
                End If

                Dim Record_Start, Max_Hour_Event_Time, Max_Hour_Event_Time2, Records_per_Block, time_stamp_diff, seconds_last_block, j, axis, axis2 As Integer
                Dim sample_time As Double
                Dim temp_V As Single
                Record_Start = 256
                Dim V, V2 As Single
                ' V scales channel A's three words and V2 scales channel B's. A b57 record is six
                ' signed words, plus the counter word when b3 is set.
                V = Util1.evalue(0, 1, Util1.EvHeadData(12) And b0123)
                V2 = Util1.evalue(0, 1, Util1.EvHeadData(12) And b4567)
                sample_time = Util1.EvHeadData(13)
                Dim date_stm_temp As DateTime
                date_stm_temp = Util1.Etime(Util1.EvHeadData(19), Util1.EvHeadData(20), Util1.EvHeadData(21))
                ' The hour range, per-hour record counts and last-hour adjustment follow the same
                ' rules as the single-channel layout above.
                Max_Hour_Event_Time = CInt(Val(Hex(Util1.EvHeadData(19))))
                If (Val(Hex(Util1.EvHeadData(16))) = Val(Hex(Util1.EvHeadData(36)))) Then
                    Max_Hour_Event_Time2 = CInt(Val(Hex(Util1.EvHeadData(39))))       ' At the beginning of the event
                Else
                    Max_Hour_Event_Time2 = CInt(Val(Hex(Util1.EvHeadData(39))) + 24)
                End If
                Hour_block_start = 0
                Event_block(Hour_block_start) = &HE0

                Do
                    If (Max_Hour_Event_Time = Val(Hex(Util1.EvHeadData(19)))) Then
                        time_stamp_diff = CInt(60 * Val(Hex(Util1.EvHeadData(20))) + Val(Hex(Util1.EvHeadData(21))))
                    Else
                        time_stamp_diff = 0
                    End If
                    If (Max_Hour_Event_Time = Max_Hour_Event_Time2) Then
                        'put the time stamp in seconds
                        time_stamp_diff = CInt(60 * Val(Hex(Util1.EvHeadData(40))) + Val(Hex(Util1.EvHeadData(41))) - time_stamp_diff)
                        If (time_stamp_diff <= 0) Then Exit Do
                        Records_per_Block = CInt(Int(time_stamp_diff / Util1.EvHeadData(13)))
                    Else
                        time_stamp_diff = 3600 - time_stamp_diff
                        Records_per_Block = CInt(Int(time_stamp_diff / Util1.EvHeadData(13)))
                    End If

                    Max_Hour_Event_Time = Max_Hour_Event_Time + 1
                    If (Max_Hour_Event_Time = Max_Hour_Event_Time2) Then
                        seconds_last_block = 0
                        seconds_last_block = CInt(60 * Val(Hex(Util1.EvHeadData(40))) + Val(Hex(Util1.EvHeadData(41))))
                        If (seconds_last_block < sample_time) Then
                            Records_per_Block = Records_per_Block - 1
                        End If
                    End If
                    Record_Start = CInt(&H20 + Event_block(Hour_block_start))

                    Hour_block_start = Hour_block_start + 1
                    If (Records_per_Block <= 0) Then Exit Do
                    If (Eventdata(Record_Start) = &H80 And Eventdata(Record_Start + 1) = 1) Then
                        Util1.DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                        Exit Do
                    End If

                    For j = 1 To Records_per_Block
                        s = date_stm_temp.ToString("T")
                        date_stm_temp = DateAdd(DateInterval.Second, sample_time, date_stm_temp)
                        If (Eventdata(Record_Start) = &H80 And Eventdata(Record_Start + 1) = 1) Then
                            Util1.DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & Records_per_Block, 2)
                            Exit Do
                        End If

                        For axis = 1 To 3
                            temp_V = (&H8000 + 256 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)) Mod &H10000 - &H8000
                            temp_V = temp_V * V
                            s = s & comma & temp_V
                            Record_Start = Record_Start + 2
                        Next

                        ' Channel B's three words come straight after channel A's within the same
                        ' record, so the reads must follow that order to stay aligned.
                        If ((Util1.EvHeadData(6) And b4567) = b57) Then
                            'second contour out  record/event starts  here
                            For axis2 = 1 To 3
                                temp_V = (&H8000 + 256 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)) Mod &H10000 - &H8000
                                temp_V = temp_V * V2
                                s = s & comma & temp_V
                                Record_Start = Record_Start + 2
                            Next
                        End If

                        If ((Util1.EvHeadData(6) And b3) = b3) Then
                            If (Util1.testmode = 1) Then
                                temp_V = &H100 * Eventdata(Record_Start) + Eventdata(Record_Start + 1)
                                s = s & comma & temp_V
                            End If
                            Record_Start = Record_Start + 2
                        End If

                        MyFile.WriteLine(s)
                    Next
                Loop While (Max_Hour_Event_Time <= Max_Hour_Event_Time2)
            ElseIf ((Util1.EvHeadData(6) And b6) = b6) Then               'VDV
                ' Byte 14 only chooses the label: non-zero names the first total a 16 Hour VDV,
                ' and zero names it an 8 Hour VDV.
                If (Util1.EvHeadData(14) <> 0) Then
                    s = ",,,16 Hour VDV"
                Else
                    s = ",,,8 Hour VDV"
                End If
                s = Util1.EUnits(s, Util1.EvHeadData(12) And b0123)
                s += ",,,Event VDV"
                s = Util1.EUnits(s, Util1.EvHeadData(12) And b0123)
                MyFile.WriteLine(s)
                MyFile.WriteLine(",,X,Y,Z,X,Y,Z")
                s = ",,"
                ' The six totals come from header byte pairs 44 to 55, each passed with the higher
                ' byte first and b3 as the unit argument. They give X, Y and Z for each total in
                ' turn.
                s = s & Util1.Eformat(Util1.evalue(Util1.EvHeadData(45), Util1.EvHeadData(44), b3)) 'X
                s = s + "," & Util1.Eformat(Util1.evalue(Util1.EvHeadData(47), Util1.EvHeadData(46), b3)) 'Y
                s = s + "," & Util1.Eformat(Util1.evalue(Util1.EvHeadData(49), Util1.EvHeadData(48), b3)) 'Z
                s = s + "," & Util1.Eformat(Util1.evalue(Util1.EvHeadData(51), Util1.EvHeadData(50), b3)) 'X
                s = s + "," & Util1.Eformat(Util1.evalue(Util1.EvHeadData(53), Util1.EvHeadData(52), b3)) 'Y
                s = s + "," & Util1.Eformat(Util1.evalue(Util1.EvHeadData(55), Util1.EvHeadData(54), b3)) 'Z
                MyFile.WriteLine(s)
                MyFile.WriteLine("")
                s = Util1.EUnits(",,,1 Hour VDV", Util1.EvHeadData(12) And b0123) & Util1.EUnits(",,,Cumulative VDV", Util1.EvHeadData(12) And b0123)
                MyFile.WriteLine(s)
                MyFile.WriteLine("Date,Time,X,Y,Z,X,Y,Z")

                Dim Event_block(25) As UInteger
                Dim cvdv_x, cvdv_y, cvdv_z As Double
                Dim Hour_block_start As Integer
                Dim end_addr, Event_block_start, end_addr_1 As UInteger

                Hour_block_start = 1                        'start for the output
                ' The running totals start at zero before the walk and carry across hour blocks,
                ' so each row's cumulative value includes every earlier block in the chain.
                cvdv_x = 0
                cvdv_y = 0
                cvdv_z = 0
                end_addr = &H7F800000
                end_addr = end_addr + &HFF + &HFF00 + &HFF0000
                Event_block_start = Util1.EAddr(Util1.EvHeadData, 24)
                end_addr_1 = Util1.EAddr(Util1.EvHeadData, 28)
                While (end_addr_1 <> end_addr)
                    s = ""
                    end_addr_1 = end_addr_1 - Event_block_start
                    If end_addr_1 > Eventdata.Count - 32 Then Exit While
                    If (Eventdata(end_addr_1) <> &H80) Then Exit While
                    If Hour_block_start > UBound(Event_block) Then ReDim Preserve Event_block(Hour_block_start)
                    Event_block(Hour_block_start) = end_addr_1
                    Hour_block_start = Hour_block_start + 1
                    ' Here an hour block gives the date at bytes 21 to 23, hours and minutes at 14
                    ' and 15 with seconds passed as 0, and the 1 Hour VDV for X, Y and Z from the
                    ' pairs (9,8), (11,10) and (13,12).
                    s = Util1.Edate(Eventdata(end_addr_1 + 21), Eventdata(end_addr_1 + 22), Eventdata(end_addr_1 + 23))

                    'AXIS DATA TIME
                    s = s + comma & Util1.Etime(Eventdata(end_addr_1 + 14), Eventdata(end_addr_1 + 15), 0)
                    s = s + comma & Util1.evalue(Eventdata(end_addr_1 + 9), Eventdata(end_addr_1 + 8), Util1.EvHeadData(12) And b0123)
                    s = s + comma & Util1.evalue(Eventdata(end_addr_1 + 11), Eventdata(end_addr_1 + 10), Util1.EvHeadData(12) And b0123)
                    s = s + comma & Util1.evalue(Eventdata(end_addr_1 + 13), Eventdata(end_addr_1 + 12), Util1.EvHeadData(12) And b0123)

                    ' EVDVPow folds the same byte pair into that axis's total, and EVDVRoot turns
                    ' the total into the printed cumulative value. The format "####.###" keeps at
                    ' most three decimals and drops a leading zero, so 0.5 prints as .5.
                    cvdv_x = Util1.EVDVPow(cvdv_x, Eventdata(end_addr_1 + 9), Eventdata(end_addr_1 + 8))
                    s = s + comma + Format(Util1.EVDVRoot(cvdv_x), "####.###")
                    cvdv_y = Util1.EVDVPow(cvdv_y, Eventdata(end_addr_1 + 11), Eventdata(end_addr_1 + 10))
                    s = s + comma + Format(Util1.EVDVRoot(cvdv_y), "####.###")
                    cvdv_z = Util1.EVDVPow(cvdv_z, Eventdata(end_addr_1 + 13), Eventdata(end_addr_1 + 12))
                    s = s + comma + Format(Util1.EVDVRoot(cvdv_z), "####.###")

                    MyFile.WriteLine(s)
                    end_addr_1 = Util1.EAddr(Eventdata, end_addr_1 + 28)
                End While
                MyFile.WriteLine("")
                s = ",,VDV"
                s = Util1.EUnits(s, Util1.EvHeadData(12) And b0123)
                MyFile.WriteLine(s)
                MyFile.WriteLine(",X,Y,Z")

                ' Records here are a fixed 30 seconds apart (V = 30) instead of using byte 13's
                ' spacing, and each signed word is scaled by 0.001.
                Dim x, Hour_start, max_event_dur, Records_per_Block, time_stamp_diff, j, axis As Integer
                Dim testval As Single
                x = 256
                Dim V As Double
                V = 30.0
                Dim start_time As DateTime
                start_time = Util1.Etime(Util1.EvHeadData(19), Util1.EvHeadData(20), Util1.EvHeadData(21))
                ' Hour_start and max_event_dur count hours the same way Max_Hour_Event_Time and
                ' Max_Hour_Event_Time2 do in the other layouts.
                Hour_start = CInt(Val(Hex(Util1.EvHeadData(19))))

                If (Val(Hex(Util1.EvHeadData(16))) = Val(Hex(Util1.EvHeadData(36)))) Then
                    max_event_dur = CInt(Val(Hex(Util1.EvHeadData(39))))
                Else
                    max_event_dur = CInt(Val(Hex(Util1.EvHeadData(39))) + 24)
                End If

                Hour_block_start = 0
                Event_block(Hour_block_start) = &HE0

                Do
                    If (Hour_start = Val(Hex(Util1.EvHeadData(19)))) Then
                        time_stamp_diff = CInt(60 * Val(Hex(Util1.EvHeadData(20))) + Val(Hex(Util1.EvHeadData(21))))
                    Else
                        time_stamp_diff = 0
                    End If

                    If (Hour_start = max_event_dur) Then
                        'put the time stamp in seconds
                        time_stamp_diff = CInt(60 * Val(Hex(Util1.EvHeadData(40))) + Val(Hex(Util1.EvHeadData(41))) - time_stamp_diff)
                        If (time_stamp_diff <= 0) Then Exit Do
                        ' CInt rounds to the nearest whole number, with ties going to the even
                        ' one, instead of truncating as Int does elsewhere. The last hour also
                        ' loses one record: an end at 12:05:00 gives 300 / 30 - 1 = 9, while a
                        ' full hour gives 3600 / 30 = 120.
                        Records_per_Block = CInt(time_stamp_diff / V - 1)
                    Else
                        time_stamp_diff = 3600 - time_stamp_diff
                        Records_per_Block = CInt(time_stamp_diff / V)
                    End If
                    Hour_start = Hour_start + 1
                    x = CInt(&H20 + Event_block(Hour_block_start))
                    Hour_block_start = Hour_block_start + 1

                    If (Records_per_Block <= 0) Then Exit Do
                    If (Eventdata(x) = &H80 And Eventdata(x + 1) = 1) Then                'Immeadiate then cont
                        Util1.DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                        Exit Do
                    End If

                    For j = 1 To Records_per_Block
                        ' The other layouts use the culture-dependent "T" pattern. This one always
                        ' writes a 24-hour HH:mm:ss clock.
                        s = start_time.ToString("HH:mm:ss")
                        start_time = DateAdd(DateInterval.Second, V, start_time)

                        If (Eventdata(x) = &H80 And Eventdata(x + 1) = 1) Then
                            Util1.DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & Records_per_Block, 2)
                            Exit Do
                        End If

                        For axis = 1 To 3
                            testval = (&H8000 + 256 * Eventdata(x) + Eventdata(x + 1)) Mod &H10000 - &H8000
                            ' A raw value of 1500 becomes 1.5.
                            testval = testval * 0.001
                            s = s & comma & testval
                            x = x + 2
                        Next

                        If ((Util1.EvHeadData(6) And b3) = b3) Then
                            If (Util1.testmode = 1) Then
                                testval = &H100 * Eventdata(x) + Eventdata(x + 1)
                                s = s & comma & testval
                            End If
                            x = x + 2
                        End If

                        MyFile.WriteLine(s)
                    Next
                Loop While (Hour_start <= max_event_dur)

                ' For a VDV event that also carries b5, the main file is closed here and a second
                ' file is written. All output from this point on goes to that second file.
                If ((Util1.EvHeadData(6) And b5) = b5) Then
                    Dim k2, cLen2, rec, axis2 As Integer
                    Dim sx2 As String
                    Dim V2 As Single
                    MyFile.Close()
                    ' The name loses its last four characters and gains a.csv, so ev12.csv becomes
                    ' ev12a.csv. This works only for paths that end in a four-character extension.
                    fnfilename = Mid(CStr(fnfilename), 1, Len(fnfilename) - 4) & "a.csv"
                    s = "V9000"
                    My.Computer.FileSystem.WriteAllText(fnfilename, s, False)
                    MyFile = My.Computer.FileSystem.OpenTextFileWriter(fnfilename, True)
                    ss = ""
                    temp = ""

                    'HEADER
                    For k2 = 1 To 8
                        Select Case k2
                            Case 1
                                ' As in the main file, this row continues the V9000 line written
                                ' just before it.
                                s = comma + CStr(Util1.EvHeadData(4) + 256 * Util1.EvHeadData(5))
                            Case 2
                                s = "Event No"
                                s = s + comma + CStr(Util1.EvHeadData(2) + 256 * Util1.EvHeadData(3))
                            Case 3
                                s = "Event Type"
                                s = s + comma & Util1.Etype(Util1.EvHeadData(6))
                            Case 4
                                s = "Units" + comma
                                s = Util1.EUnits(s, Util1.EvHeadData(12) And b0123)
                                ' Both unit codes are written here with no b7 test, and the End
                                ' Time row below is written with no b56 test.
                                s += comma
                                s = Util1.EUnits(s, Util1.EvHeadData(12) And b4567)
                            Case 5
                                s = "Start Date"
                                s = s + comma & Util1.Edate(Util1.EvHeadData(16), Util1.EvHeadData(17), Util1.EvHeadData(18))
                            Case 6
                                s = "Start Time"
                                s = s + comma & Util1.Etime(Util1.EvHeadData(19), Util1.EvHeadData(20), Util1.EvHeadData(21))
                            Case 7
                                s = "End Time"
                                s = s + comma & Util1.Etime(Util1.EvHeadData(39), Util1.EvHeadData(40), Util1.EvHeadData(41))
                            Case 8
                                sx2 = ""
                                If (Util1.EvHeadData(64) <> 255) Then
                                    For cLen2 = 64 To 79
                                        sx2 += Chr(Util1.EvHeadData(cLen2))
                                    Next
                                End If
                                s = "Location"
                                s = s + comma + sx2
                        End Select
                        MyFile.WriteLine(s)
                    Next
                    MyFile.WriteLine("")
                    'GPS LOCATION
                    If (Util1.EvHeadData(192) <> 255) Then
                        If ((Util1.EvHeadData(192) And b3) = b3) Then
                            s = "GPS" + comma
                            If (Util1.eGPS("ns") = "S") Then s += "-"
                            s = s & Util1.llsplit(Util1.eGPS("lat"), 2) & comma
                            If (Util1.eGPS("we") = "W") Then s += "-"
                            s = s & Util1.llsplit(Util1.eGPS("long"), 3)
                            MyFile.WriteLine(s)
                        End If
                        MyFile.WriteLine("")
                    End If

                    ' The extra empty column lines up with the Hour n label that each summary row
                    ' carries.
                    s = Util1.EUnits("Date,,Max Event Time,Cont.", Util1.EvHeadData(12) And b4567)
                    MyFile.WriteLine(s)
                    Hour_block_start = 1                        'start for the output
                    end_addr = &H7F800000
                    end_addr = end_addr + &HFF + &HFF00 + &HFF0000
                    Event_block_start = Util1.EAddr(Util1.EvHeadData, 24)
                    end_addr_1 = Util1.EAddr(Util1.EvHeadData, 28)
                    While (end_addr_1 <> end_addr)
                        s = ""
                        end_addr_1 = end_addr_1 - Event_block_start
                        If end_addr_1 > Eventdata.Count - 32 Then Exit While
                        If (Eventdata(end_addr_1) <> &H80) Then Exit While
                        ' This walk refills the Event_block array left by the VDV pass, from index
                        ' 1, starting from the same header addresses.
                        Event_block(Hour_block_start) = end_addr_1
                        Hour_block_start = Hour_block_start + 1
                        If ((Util1.EvHeadData(6) And b5) = b5) Then
                            s = Util1.Edate(Eventdata(end_addr_1 + 21), Eventdata(end_addr_1 + 22), Eventdata(end_addr_1 + 23))
                            ' Hour_block_start has already moved past the slot just filled, so the
                            ' first block is labelled Hour 1.
                            s = s & comma & "Hour " & (Hour_block_start - 1)
                            'AXIS DATA TIME
                            s = s + comma & Util1.Etime(Eventdata(end_addr_1 + 20), Eventdata(end_addr_1 + 19), Eventdata(end_addr_1 + 18))
                            s = s + comma & Util1.evalue(Eventdata(end_addr_1 + 16), Eventdata(end_addr_1 + 17), Util1.EvHeadData(12) And b4567)
                        End If
                        MyFile.WriteLine(s)
                        end_addr_1 = Util1.EAddr(Eventdata, end_addr_1 + 28)
                    End While
                    MyFile.WriteLine("")
                    s = Util1.EUnits(",,Cont.", Util1.EvHeadData(12) And b4567)
                    MyFile.WriteLine(s)
                    MyFile.WriteLine(",L,V,T")

                    x = 256
                    ' V now holds byte 13's spacing in seconds, which advances the clock. The
                    ' record-count divisions below read byte 13 directly.
                    V = Util1.EvHeadData(13)
                    V2 = Util1.evalue(0, 1, Util1.EvHeadData(12) And b4567)
                    start_time = Util1.Etime(Util1.EvHeadData(19), Util1.EvHeadData(20), Util1.EvHeadData(21))
                    Hour_start = CInt(Val(Hex(Util1.EvHeadData(19))))
                    If (Val(Hex(Util1.EvHeadData(16))) = Val(Hex(Util1.EvHeadData(36)))) Then
                        max_event_dur = CInt(Val(Hex(Util1.EvHeadData(39))))
                    Else
                        ' When the start and end days differ but byte 6 masked with &HFF is zero,
                        ' the last hour is taken as 24 instead of the end hour plus 24.
                        If ((Util1.EvHeadData(6) And &HFF) <> 0) Then
                            max_event_dur = CInt(Val(Hex(Util1.EvHeadData(39))) + 24)
                        Else
                            max_event_dur = 24
                        End If
                    End If

                    Hour_block_start = 0
                    Event_block(Hour_block_start) = &HE0

                    Do
                        If (Hour_start = Val(Hex(Util1.EvHeadData(19)))) Then
                            time_stamp_diff = CInt(60 * Val(Hex(Util1.EvHeadData(20))) + Val(Hex(Util1.EvHeadData(21))))
                        Else
                            time_stamp_diff = 0
                        End If

                        If (Hour_start = max_event_dur) Then
                            'put the time stamp in seconds
                            time_stamp_diff = CInt(60 * Val(Hex(Util1.EvHeadData(40))) + Val(Hex(Util1.EvHeadData(41))) - time_stamp_diff)
                            If (time_stamp_diff <= 0) Then Exit Do
                            Records_per_Block = CInt(Int(time_stamp_diff / Util1.EvHeadData(13)))
                        Else
                            time_stamp_diff = 3600 - time_stamp_diff
                            Records_per_Block = CInt(Int(time_stamp_diff / Util1.EvHeadData(13)))
                        End If

                        Hour_start = Hour_start + 1
                        ' Channel B's records start 960 bytes past the hour's data start when b3
                        ' is set, and 720 bytes past it otherwise. The data start is 256 for the
                        ' first hour and 32 bytes past the hour block for each later hour.
                        x = CInt(&H20 + Event_block(Hour_block_start))
                        If ((Util1.EvHeadData(6) And b3) = b3) Then
                            x = 960 + x
                        Else
                            x = 720 + x
                        End If
                        Hour_block_start = Hour_block_start + 1

                        If (Records_per_Block <= 0) Then Exit Do
                        If (Eventdata(x) = &H80 And Eventdata(x + 1) = 1) Then
                            Util1.DisplayError(CStr(start_time) & " Export: Data Processing Error - Immediate Hour Block", 2)
                            Exit Do
                        End If

                        For rec = 1 To Records_per_Block
                            s = start_time.ToString("HH:mm:ss")
                            start_time = DateAdd(DateInterval.Second, V, start_time)

                            ' If the marker appears on the last record of an hour, x moves back
                            ' one record (6 bytes, or 8 with the counter), so that row repeats the
                            ' previous record's values. A marker anywhere else stops the export
                            ' with an error.
                            If (Eventdata(x) = &H80 And Eventdata(x + 1) = 1) Then
                                If (rec = Records_per_Block) Then
                                    x = x - 6
                                    If ((Util1.EvHeadData(6) And b3) = b3) Then x = x - 2
                                Else
                                    Util1.DisplayError(CStr(start_time) & " Export: Data Processing Error - Unexpected Hour Block at record " & Records_per_Block, 2)
                                    Exit Do
                                End If
                            End If

                            For axis2 = 1 To 3
                                testval = (&H8000 + 256 * Eventdata(x) + Eventdata(x + 1)) Mod &H10000 - &H8000
                                testval = testval * V2
                                s = s & comma & testval
                                x = x + 2
                            Next

                            If ((Util1.EvHeadData(6) And b3) = b3) Then
                                If (Util1.testmode = 1) Then
                                    testval = &H100 * Eventdata(x) + Eventdata(x + 1)
                                    s = s & comma & testval
                                End If
                                x = x + 2
                            End If

                            MyFile.WriteLine(s)
                        Next
                    Loop While (Hour_start <= max_event_dur)
                End If
                'END VDV
            End If
        End If
        ' This closes whichever file is open: the main file, or the a.csv file if the second file
        ' was written.
        MyFile.Close()
    End Sub
End Class
