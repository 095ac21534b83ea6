Partial Public Class eventheader
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes seven header lines and an optional GPS line, then readings in one of four layouts
    ''' chosen by event type byte 6: A-level records (&amp;H10, &amp;H90, &amp;HB0), one-channel
    ''' hourly blocks (&amp;H40), &amp;H30 blocks or &amp;H20 blocks. Header fields come from
    ''' EvHeadData and readings from Eventdata.
    ''' </summary>
    Private Sub ExportEventSaved(ByVal fnfilename)
        Dim count, ok As Integer
        Dim txt, sep As String
        Dim sw As IO.StreamWriter
        Dim units As Byte
        Dim blockaddr As UInt32
        Dim nextblock As UInt32
        sep = ","   'ms version
        count = 0

        DisplayError("", 0)

        txt = "V9000"
        ' Creates or empties the file and writes the tag without a newline, so the first
        ' header line is appended to it. The result is "V9000 Serial Number,..." on one line,
        ' and the leading space in that label keeps the two words apart.
        My.Computer.FileSystem.WriteAllText(fnfilename, txt, False)
        sw = My.Computer.FileSystem.OpenTextFileWriter(fnfilename, True)

        'get header information for first 8 lines of text file
        txt = ""

        Dim comments As String = ""
        Dim line As Integer, ch As Integer
        For ic = 1 To 7
            Select Case ic
                Case 1
                    txt = " Serial Number"
                    ' Header numbers are 16-bit, low byte first: bytes &H39,&H30 give 57 + 256
                    ' * 48 = 12345.
                    txt = txt & sep & CStr(EvHeadData(4) + 256 * EvHeadData(5))

                Case 2
                    txt = "Event Number"
                    txt = txt & sep & CStr(EvHeadData(2) + 256 * EvHeadData(3))
                Case 3
                    txt = "Event Type"
                    txt = txt & sep & Etype(EvHeadData(6))
                Case 4
                    txt = "Units" & sep
                    txt = EUnits(txt, EvHeadData(12) And b0123)
                    ' With bit 7 of the type set, a second units column is added from the high
                    ' nibble of byte 12. Type &HB0 is excepted, since its channel B values are
                    ' not exported.
                    If (EvHeadData(6) And b7) Then
                        If (EvHeadData(6) And b4567) = b457 Then

                        Else
                            txt = txt & sep
                            txt = EUnits(txt, EvHeadData(12) And b4567)
                        End If
                    End If

                Case 5
                    txt = "Start Date"
                    txt = txt & sep & Edate(EvHeadData(16), EvHeadData(17), EvHeadData(18))
                Case 6
                    txt = "Start Time"
                    txt = txt & sep & Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                Case 7
                    Dim comment As String = ""
                    ' 255 in the first comment byte means none was entered. Otherwise all 16
                    ' bytes, 64 to 79, are taken as characters, padding included.
                    If EvHeadData(64) = 255 Then
                        'no comment entered
                    Else
                        For line = 64 To 79
                            comment = comment & (Chr(EvHeadData(line)))
                        Next
                    End If
                    txt = "Location"
                    txt = txt & sep & comment
            End Select

            sw.writeline(txt)
        Next

        ' A value of 255 in byte 192 skips the GPS test entirely; otherwise bit 3 decides
        ' whether a GPS line is written.
        If EvHeadData(192) <> 255 Then 'then byte char CRC (why not 256 0= pass?)
            If EvHeadData(192) And b3 Then ' has the GPS cartridge

                '------- GPS Positions ---------------------------------
                txt = "GPS" & sep
                ' South latitudes and west longitudes are written as negative numbers.
                If eGPS("ns") = "S" Then
                    txt = txt & "-"
                End If
                txt = txt & llsplit(eGPS("lat"), 2) & sep
                If eGPS("we") = "W" Then
                    txt = txt & "-"
                End If
                txt = txt & llsplit(eGPS("long"), 3)
                sw.WriteLine(txt)
            End If
        End If

        ' A blank line separates the header from the readings.
        sw.WriteLine("")

        'now do the wave data according to the dataformat (number of channels A, B, VS and battery voltage bits

        '------- Waveforms ---------------------------------
        Dim tran As Short = 0
        ' Only these event types take the first branch. Every other type falls through to the
        ' bit tests below, in order, so a type with both the &H40 and &H30 bits set is
        ' exported as one channel.
        Select Case EvHeadData(6) And b4567
            Case b4, b47, b457
                tran = 1
        End Select
        Dim waveform As Integer, FirstBlock As UInt32

        ' Need to determine if (a) there are any waveforms. 
        '   if (a) is true, then (b) the first block that meets (a) and (c) the one that is recording in case of multiple limit stops
        '   must be worked out before proceeding to output records.

        ' to review this, the A_L_only 8 bit structure is: OK, ARMS, SIL7, SIL6, not used, TB_error, TA_error, stopped
        '   If just A_L is turned on, then the 2 channel waveform data 256 *4 buffers, 4 bytes per sample up to 2048 samples

        Dim Linfo As String, Vinfo As String, Tinfo As String, Iinfo As String, Cinfo As String, Prtline As String
        Dim dat_per_rec As Integer, nsrec, offset0 As Integer
        Dim SS As Long, Multiplier As Single, Rangeval As Single, Multiplier_b As Single
        Dim jj As Integer
        Dim reading_counter As Integer 'testmode
        If tran = 1 Then
            If (EvHeadData(6) And b4) = b4 Then
                'include the A_Level data here
                Linfo = "time" : Vinfo = "seconds"
                Linfo = Linfo & sep & sep & "Channel A" & sep
                Vinfo = Vinfo & sep & "L" & sep & "V" & sep & "T"

                If (EvHeadData(6) And b4567) = b47 Then
                    Linfo = Linfo & sep & sep & "Channel B" & sep
                    Vinfo = Vinfo & sep & "L" & sep & "V" & sep & "T"
                End If
                If (EvHeadData(6) And b2) = b2 Then
                    Linfo = Linfo & sep & "Air OP" : Vinfo = Vinfo & sep & "Pa"
                End If
                If (EvHeadData(6) And b3) = b3 Then
                    If testmode = 1 Then
                        If reading_counter = 1 Then
                            Linfo = Linfo & sep & "reading" : Vinfo = Vinfo & sep & "counter"
                        End If
                    End If
                End If

                sw.WriteLine(Linfo)
                sw.WriteLine(Vinfo)

                jj = EChanCount(EvHeadData(6))   'enables the channels to be set in an array. based one.
                ' Takes the block count from bytes 32-33 (low byte first), less the 256-byte
                ' header block, converts it to bytes, and divides by 2 bytes per value per
                ' channel. Bytes 9,0 with jj = 4 give (9 - 1) * 256 / 8 = 256 records. A part
                ' record left at the end is not counted.
                dat_per_rec = (((EvHeadData(32) + &H100 * EvHeadData(33)) - 1) * 256) \ (jj * 2)     'get the number of 2 byte values per sample
                ' Samples start after the 256-byte header block.
                offset0 = 256
                ' 5/8/2011 set up the scaling factor for the record(s)
                Multiplier = evalue(0, 1, EvHeadData(12) And b0123) '5/8/2011 have moved these constants out of the subroutine 8/14/2011 added missing }
                Multiplier_b = evalue(0, 1, EvHeadData(12) And b4567)

                For nsrec = 0 To dat_per_rec - 1
                    ' SS counts records from 0, so the time column is the record index / 1000:
                    ' record 1500 prints 1.5.
                    Prtline = CStr(SS / 1000)
                    ' A &H80,&H02 pair inside the sample area stops the export. botm leads
                    ' past the remaining branches to closing the file, so rows already written
                    ' are kept.
                    If Eventdata(offset0) = &H80 And Eventdata(offset0 + 1) = &H2 Then
                        MsgBox("Unexpected end marker at record " & SS, MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2)
                        GoTo botm
                    End If

                    For jjj = 1 To 3 'always 3 for 1 channel
                        ' Turns two big-endian bytes into a signed 16-bit count. Bytes
                        ' &HFF,&HFE give 65534; adding &H8000 and taking mod &H10000 gives
                        ' 32766; subtracting &H8000 gives -2.
                        Rangeval = ((&H8000L + 256 * Eventdata(offset0) + Eventdata(offset0 + 1)) Mod &H10000) - &H8000L
                        Rangeval = Rangeval * Multiplier '5/8/2011
                        Prtline = Prtline & sep & CStr(Rangeval)
                        offset0 = offset0 + 2
                    Next
                    If ((EvHeadData(6) And b4567) = b47) Or ((EvHeadData(6) And b4567) = b457) Then
                        'this event has 3 x A_L to add
                        For jjj = 1 To 3 'always 3 for 1 channel
                            Rangeval = ((&H8000L + 256 * Eventdata(offset0) + Eventdata(offset0 + 1)) Mod &H10000) - &H8000L
                            ' For type &HB0 the channel B values are read past but not
                            ' written, matching the header, which has no channel B columns for
                            ' that type.
                            If (EvHeadData(6) And b4567) <> b457 Then
                                Rangeval = Rangeval * Multiplier_b
                                Prtline = Prtline & sep & CStr(Rangeval)
                            End If
                            offset0 = offset0 + 2
                        Next
                    End If
                    If EvHeadData(6) And b2 Then
                        Rangeval = (&H8000L + 256 * Eventdata(offset0) + Eventdata(offset0 + 1)) Mod &H10000 - &H8000L
                        ' Air overpressure is fixed at 0.1 Pa per count whatever the units
                        ' setting: 125 counts prints 12.5.
                        Rangeval = Rangeval * 0.1  '8843 0.1 pa
                        Prtline = Prtline & sep & CStr(Rangeval)
                        offset0 = offset0 + 2
                    End If
                    ' When flag &H8 is set, the test channel's two bytes are always skipped,
                    ' whether printed or not, so later records stay aligned.
                    If EvHeadData(6) And b3 Then
                        ' version 7.42 testmode - display single raw channel data
                        If testmode = 1 Then
                            Rangeval = ((256 * Eventdata(offset0) + Eventdata(offset0 + 1)))
                            If reading_counter = 1 Then
                                Prtline = Prtline & sep & CStr(Rangeval)
                            End If
                        End If
                        offset0 = offset0 + 2
                    End If
                    sw.WriteLine(Prtline)
                    SS = SS + 1
                Next
            End If

botm:
        ElseIf (EvHeadData(6) And b6) = b6 Then
            'one channel wave form. only onestring of data but may have many records
            Dim Blockaddrs(25) As UInt32, zz As Integer, maxaddr As UInt32
            Dim timemark As UInteger
            'assume that there is only one batch of waveforms in one V9000 event record. 
            '             find the records and add them latest first
            'first find the latest in time - this may not work with leap years!!

            zz = 1

            ' Together with the next line this builds the end-of-chain value &H807FFFFF
            ' (&H7F800000 + &HFFFFFF). The walk stops when a next-block address equals it.
            maxaddr = &H7F800000UI
            maxaddr = maxaddr + (CLng(&HFF) + &HFF00L + &HFF0000L)
            blockaddr = EAddr(EvHeadData, 24)
            nextblock = EAddr(EvHeadData, 28)
            Do While nextblock <> maxaddr
                Dim hrstime As String
                hrstime = ""
                ' Header addresses are absolute. Subtracting the event's own start address,
                ' read at offset 24, turns them into indexes into Eventdata: a block at &H1100
                ' in an event starting at &H1000 is index &H100.
                nextblock = nextblock - blockaddr
                If nextblock > Eventdata.Count - 32 Then
                    Exit Do
                End If
                ' Every chained block must begin with &H80. The first one that does not ends
                ' the walk.
                If Not (Eventdata(nextblock) = &H80) Then  ' need not to find waveform here'
                    Exit Do
                End If
                ' Index 0 is kept for the first hour, which is set to &HE0 later. Chained
                ' blocks therefore fill from 1 upwards, the array growing past 25 of them.
                If zz > UBound(Blockaddrs) Then ReDim Preserve Blockaddrs(zz)
                Blockaddrs(zz) = nextblock
                zz = zz + 1
                hrstime = Etime(Eventdata(nextblock + 14), Eventdata(nextblock + 15), 0)
                hrstime = hrstime & sep & evalue(Eventdata(nextblock + 9), Eventdata(nextblock + 8), EvHeadData(12) And b0123)
                hrstime = hrstime & sep & evalue(Eventdata(nextblock + 11), Eventdata(nextblock + 10), EvHeadData(12) And b0123)
                hrstime = hrstime & sep & evalue(Eventdata(nextblock + 13), Eventdata(nextblock + 12), EvHeadData(12) And b0123)

                If EvHeadData(6) And b5 Then '5/8/2011 
                    'include the timemark but lose the serial number
                    hrstime = hrstime & sep
                    hrstime = hrstime & sep & Edate(Eventdata(nextblock + 21), Eventdata(nextblock + 22), Eventdata(nextblock + 23))   'date (y/m/d)
                    hrstime = hrstime & sep & Etime(Eventdata(nextblock + 20), Eventdata(nextblock + 19), Eventdata(nextblock + 18))   'time (h/m/s)
                    hrstime = hrstime & sep & evalue(Eventdata(nextblock + 16), Eventdata(nextblock + 17), EvHeadData(12) And b4567)
                End If
                sw.WriteLine(hrstime)
                ' Each block carries its successor's address at offset 28, the same place the
                ' header keeps the first one.
                nextblock = EAddr(Eventdata, nextblock + 28)
            Loop
            sw.WriteLine("")
            sw.WriteLine("")
            sw.WriteLine("VDV,X,Y,Z")
            offset0 = 256
            Dim testtime As Double  '  indicates the number of seconds between blocks - should be 30
            Dim currtime As Date
            Dim starthour, endhour, currhour, nowmins, hourscount, currhourmins As Integer
            testtime = 30
            currtime = CDate(Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21)))
            ' Time and date bytes are BCD, so Hex then Val reads their digits as decimal. An
            ' hour byte of &H23 gives "23" and then 23, not 35.
            currhour = CInt(Val(Hex(EvHeadData(19))))

            ' When the start and end date bytes differ, the end hour is counted past midnight,
            ' so an end hour of 02 becomes 26. The loop only counts upward from the start
            ' hour, so this lets it still reach the end.
            If (Val(Hex(EvHeadData(16)))) = (Val(Hex(EvHeadData(36)))) Then
                'dates are good (so far)
                endhour = CInt(Val(Hex(EvHeadData(39)))) 'this is not set for immediate upload
            Else
                endhour = CInt(Val(Hex(EvHeadData(39))) + 24)
            End If
            zz = 0
            ' The first hour's data sits straight after the header: &HE0 + 32 = 256, the same
            ' start used for offset0 elsewhere. Later hours start 32 bytes into the block
            ' stored at the same index during the chain walk.
            Blockaddrs(zz) = &HE0
            Do
                'calculate number of minutes in the next hour
                If currhour = Val(Hex(EvHeadData(19))) Then
                    ' Despite the name, this is seconds into the hour. A start at 15 min 20 s
                    ' gives 60 * 15 + 20 = 920, leaving 2680 s, or 89.33 records at 30 s each.
                    ' Only the start hour begins part way; later hours start at 0.
                    nowmins = CInt(60 * Val(Hex(EvHeadData(20))) + (Val(Hex(EvHeadData(21))))) '2/11/10 - was EvHeadData(20) bug.
                Else
                    nowmins = 0
                End If
                If currhour = endhour Then
                    ' In the end hour the span runs up to the end minute:second in bytes
                    ' 40-41. It starts from the start minute:second when the event began in
                    ' that same hour, or from 0 otherwise.
                    nowmins = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - nowmins)
                    ' An end at or before the start within the same hour stops this section
                    ' instead of producing a negative count.
                    If nowmins <= 0 Then 'this is fudge in case of screwed bad data check after 26/10/2010
                        Exit Do
                    Else
                        ' The end hour writes one record fewer than its span holds.
                        hourscount = CInt(nowmins / testtime - 1)
                    End If
                Else 'is this setup for full hour recording? '8852 - no effect
                    nowmins = 3600 - nowmins
                    ' CInt rounds half to even, so 2685 s / 30 = 89.5 gives 90 here, where the
                    ' continuous section's Int would give 89.
                    hourscount = CInt(nowmins / testtime)
                End If

                currhour = currhour + 1
                ' zz has to advance once per hour, even for an hour that is then skipped, so
                ' that each hour takes the next block.
                offset0 = 32 + Blockaddrs(zz) ' this is first all event IMMEDIATE data)
                zz = zz + 1 'next address
                If hourscount <= 0 Then
                    Exit Do
                End If

                ' A &H80,&H01 pair where the hour's first record should be means the block
                ' holds no hourly records. The section stops with an error rather than
                ' printing marker bytes as values.
                If (Eventdata(offset0) = &H80) And (Eventdata(offset0 + 1) = 1) Then
                    'this is the IMMEDIATE data count in rslt$(20)
                    DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                    Exit Do
                End If

                For jj = 1 To hourscount ' this is the number of waveforms each hour
                    ' Each row is stamped before the clock advances, so the first row carries
                    ' the event start time and the next one is 30 s later.
                    Prtline = currtime.ToString("HH:mm:ss")
                    currtime = DateAdd(DateInterval.Second, testtime, currtime)

                    If (Eventdata(offset0) = &H80) And (Eventdata(offset0 + 1) = 1) Then
                        'this is the HOURLY data count in rslt$(20)
                        DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & hourscount, 2)
                        Exit Do
                    End If
                    For jjj = 1 To 3
                        Rangeval = ((&H8000L + 256 * Eventdata(offset0) + Eventdata(offset0 + 1)) Mod &H10000) - &H8000L
                        ' VDV values use a fixed 0.001 per count, not the units multiplier:
                        ' 1234 counts prints 1.234.
                        Rangeval = Rangeval * 0.001 '5/8/2011 Multiplier
                        Prtline = Prtline & sep & CStr(Rangeval)
                        offset0 = offset0 + 2
                    Next
                    If EvHeadData(6) And b3 Then
                        ' version 7.42 testmode - display single raw channel data
                        If testmode = 1 Then
                            Rangeval = 256 * Eventdata(offset0) + Eventdata(offset0 + 1)
                            Prtline = Prtline & sep & CStr(Rangeval)
                        End If
                        offset0 = offset0 + 2
                    End If
                    sw.WriteLine(Prtline)
                Next

            Loop Until (currhour > endhour)

            '------------------------------------------------------------------
            'new for continuous data capture

            If (EvHeadData(6) And b5) = b5 Then
                sw.WriteLine("")
                sw.WriteLine("")
                sw.WriteLine("Continuous,L,V,T")
                offset0 = 256
                ' Seconds per continuous record come from byte 13, which must be nonzero.
                ' Dividing by zero below yields infinity, and CInt then throws
                ' OverflowException.
                testtime = EvHeadData(13)
                Multiplier = evalue(0, 1, EvHeadData(12) And b4567)
                '11675 
                currtime = CDate(Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21)))
                currhour = CInt(Val(Hex(EvHeadData(19))))

                If (Val(Hex(EvHeadData(16)))) = (Val(Hex(EvHeadData(36)))) Then
                    'dates are good (so far)
                    endhour = CInt(Val(Hex(EvHeadData(39))))
                Else
                    If (EvHeadData(6) And &HFF) Then
                        endhour = CInt(Val(Hex(EvHeadData(39))) + 24)
                    Else
                        endhour = 24
                    End If
                End If
                zz = 0
                ' As in the VDV section, the first hour reads from &HE0 + 32. The offset is
                ' then moved past that hour's VDV records.
                Blockaddrs(zz) = &HE0
                Do
                    'calculate number of minutes in the next hour
                    If currhour = Val(Hex(EvHeadData(19))) Then
                        nowmins = CInt(60 * Val(Hex(EvHeadData(20))) + (Val(Hex(EvHeadData(21))))) '2/11/10 - was EvHeadData(20) bug
                    Else
                        nowmins = 0
                    End If
                    If currhour = endhour Then
                        nowmins = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - nowmins)
                        If nowmins <= 0 Then 'this is fudge in case of screwed bad data check after 26/10/2010
                            Exit Do
                        Else
                            ' Int truncates, so a partial record at the end of the span is
                            ' dropped: 100 s at 30 s per record gives 3.
                            hourscount = CInt(Int(nowmins / EvHeadData(13)))
                        End If
                    Else 'is this setup for full hour recording? '8852 - no effect
                        nowmins = 3600 - nowmins
                        hourscount = CInt(Int(nowmins / EvHeadData(13)))
                    End If

                    currhour = currhour + 1
                    offset0 = 32 + Blockaddrs(zz) ' this is first all event IMMEDIATE data)

                    If (EvHeadData(6) And b3) = b3 Then   'testmode
                        ' Continuous readings follow the hour's VDV records. That is 120
                        ' records (3600 s / 30 s) of 6 bytes, 720 in all, or of 8 bytes with
                        ' the test channel, 960 in all.
                        offset0 = 960 + offset0
                    Else
                        offset0 = 720 + offset0
                    End If
                    zz = zz + 1 'next address
                    If hourscount <= 0 Then
                        Exit Do
                    End If

                    If (Eventdata(offset0) = &H80) And (Eventdata(offset0 + 1) = 1) Then
                        'this is the IMMEDIATE data count in rslt$(20)
                        DisplayError(currtime & " Export: Data Processing Error - Immediate Hour Block", 2)
                        Exit Do
                    End If

                    For jj = 1 To hourscount 'this is the number of waveforms each hour
                        Prtline = currtime.ToString("HH:mm:ss")
                        currtime = DateAdd(DateInterval.Second, testtime, currtime)

                        If (Eventdata(offset0) = &H80) And (Eventdata(offset0 + 1) = 1) Then
                            'this is the HOURLY data count in rslt$(20)
                            If jj = hourscount Then
                                ' expected end of block and addition of the timemark (12 bytes)
                                offset0 = offset0 - 6 'lose the first 6 bytes address pointer
                                If (EvHeadData(6) And b3) = b3 Then   'testmode
                                    offset0 = offset0 - 2 'lose the event marker?
                                End If
                                'now do the timemark section but only date and time(hours)
                            Else
                                ' A marker on any earlier record ends the whole section, not
                                ' just the hour.
                                DisplayError(currtime & " Export: Data Processing Error - Unexpected Hour Block at record " & hourscount, 2)
                                Exit Do
                            End If
                        End If

                        For jjj = 1 To 3
                            Rangeval = ((&H8000L + 256 * Eventdata(offset0) + Eventdata(offset0 + 1)) Mod &H10000) - &H8000L
                            Rangeval = Rangeval * Multiplier '5/8/2011
                            Prtline = Prtline & sep & CStr(Rangeval)
                            offset0 = offset0 + 2
                        Next
                        If EvHeadData(6) And b3 Then
                            ' version 7.42 testmode - display single raw channel data
                            If testmode = 1 Then
                                Rangeval = 256 * Eventdata(offset0) + Eventdata(offset0 + 1)
                                Prtline = Prtline & sep & CStr(Rangeval)
                            End If
                            offset0 = offset0 + 2
                        End If
                        sw.WriteLine(Prtline)
                    Next

                Loop Until (currhour > endhour)
            End If
            '------------------------------------------------------------------
        ElseIf (EvHeadData(6) And b45) = b45 Then 'THIS IS A DUAL CHANNEL EVENT and we need to export it correctly in columns
            Dim Blockaddrs(25) As UInt32, zz As Integer, maxaddr As UInt32
            Dim timemark As UInteger

            zz = 1
            'TIME marks - 1 per event and the CH_A or CH_B so don't need the A?_levels
            maxaddr = &H7F800000UI
            maxaddr = maxaddr + (&HFF& + &HFF00& + &HFF0000&)
            blockaddr = EAddr(EvHeadData, 24)
            nextblock = EAddr(EvHeadData, 28)
            Do While nextblock <> maxaddr
                Dim hrstime As String
                hrstime = ""
                nextblock = nextblock - blockaddr
                If nextblock > Eventdata.Count - 32 Then
                    Exit Do
                End If
                If Not (Eventdata(nextblock) = &H80) Then  ' need not to find waveform here'
                    Exit Do
                End If
                If zz > UBound(Blockaddrs) Then ReDim Preserve Blockaddrs(zz)
                Blockaddrs(zz) = nextblock
                zz = zz + 1
                hrstime = hrstime & sep & Edate(Eventdata(nextblock + 21), Eventdata(nextblock + 22), Eventdata(nextblock + 23))   'date (y/m/d)
                hrstime = hrstime & sep & Etime(Eventdata(nextblock + 20), Eventdata(nextblock + 19), Eventdata(nextblock + 18))   'time (h/m/s)
                hrstime = hrstime & sep & evalue(Eventdata(nextblock + 16), Eventdata(nextblock + 17), EvHeadData(12) And b4567)
                sw.WriteLine(hrstime)
                nextblock = EAddr(Eventdata, nextblock + 28)
            Loop
            sw.WriteLine("Continuous,,CH B")
            sw.WriteLine(",L,V,T")

            offset0 = 256
            Dim testtime, currhour As Integer, v_resolution As Single, LL As Single
            Dim endhour, nowmins, hourscount As Integer
            Dim timethresh As Double, V_res, D_res As Single
            Dim currtime As Date
            Multiplier_b = evalue(0, 1, EvHeadData(12) And b4567)
            'code for time_threshold 
            timethresh = EvHeadData(13)
            currtime = CDate(Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21)))
            currhour = CInt(Val(Hex(EvHeadData(19))))

            If (Val(Hex(EvHeadData(16)))) = (Val(Hex(EvHeadData(36)))) Then
                'dates are good (so far)
                endhour = CInt(Val(Hex(EvHeadData(39)))) 'this is not set for immediate upload
            Else
                endhour = CInt(Val(Hex(EvHeadData(39))) + 24)
            End If
            zz = 0
            Blockaddrs(zz) = &HE0
            Do
                'calculate number of minutes in the next hour
                If currhour = Val(Hex(EvHeadData(19))) Then
                    nowmins = CInt(60 * Val(Hex(EvHeadData(20))) + (Val(Hex(EvHeadData(21)))))
                Else
                    nowmins = 0
                End If
                If currhour = endhour Then
                    nowmins = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - nowmins)
                    If nowmins <= 0 Then 'this is fudge in case of screwed bad data check after 26/10/2010
                        Exit Do
                    Else
                        hourscount = CInt(Int(nowmins / EvHeadData(13)))
                    End If
                Else
                    'Must be firs block of data
                    nowmins = 3600 - nowmins
                    hourscount = CInt(Int(nowmins / EvHeadData(13)))
                End If
                currhour = currhour + 1
                ' currhour has already been advanced, so this trims the hour just counted, the
                ' one before the end hour. It drops a record when the end time falls within
                ' the first timethresh seconds of the end hour.
                If currhour = endhour Then 'last hour of data  16/08/2011
                    LL = 0
                    LL = CInt((60 * Val(Hex(EvHeadData(40))) + (Val(Hex(EvHeadData(41))))))
                    If LL < timethresh Then
                        hourscount = hourscount - 1
                    End If
                End If

                offset0 = 32 + Blockaddrs(zz) ' this is first all event IMMEDIATE data)
                zz = zz + 1 'next address
                If hourscount <= 0 Then
                    Exit Do
                End If

                If (Eventdata(offset0) = &H80) And (Eventdata(offset0 + 1) = 1) Then
                    'this is the IMMEDIATE data count in rslt$(20)
                    DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                    Exit Do
                End If

                For jj = 1 To hourscount ' this is the number of waveforms each hour
                    ' The time of day (also after midnight) in the current culture's long time
                    ' format, unlike the fixed HH:mm:ss in the one-channel branch, so this
                    ' column can differ between machines.
                    Prtline = currtime.ToString("T")
                    currtime = DateAdd(DateInterval.Second, timethresh, currtime)

                    If (Eventdata(offset0) = &H80) And (Eventdata(offset0 + 1) = 1) Then
                        'this is the HOURLY data count in rslt$(20S
                        DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & hourscount, 2)
                        Exit Do
                    End If
                    For jjj = 1 To 3
                        Rangeval = ((&H8000L + 256 * Eventdata(offset0) + Eventdata(offset0 + 1)) Mod &H10000) - &H8000L
                        Rangeval = Rangeval * Multiplier_b
                        Prtline = Prtline & sep & CStr(Rangeval)
                        offset0 = offset0 + 2
                    Next

                    If EvHeadData(6) And b3 Then    'this is now testmode only
                        ' version 7.42 testmode - display single raw channel data
                        If testmode = 1 Then
                            Rangeval = 256 * Eventdata(offset0) + Eventdata(offset0 + 1)
                            Prtline = Prtline & sep & CStr(Rangeval)
                        End If
                        offset0 = offset0 + 2
                    End If


                    sw.writeline(Prtline)

                Next 'jj

            Loop Until (currhour > endhour)

        ElseIf (EvHeadData(6) And b5) = b5 Then
            'type 2 event CH_B waveform data (8.41) - expects the CH_B records (22) 
            Dim Blockaddrs(25) As UInt32, zz As Integer, maxaddr As UInt32
            Dim timemark As UInteger

            zz = 1
            'TIME marks - 1 per event and the CH_A or CH_B so don't need the A?_levels
            maxaddr = &H7F800000UI
            maxaddr = maxaddr + (&HFF& + &HFF00& + &HFF0000&)
            blockaddr = EAddr(EvHeadData, 24)
            nextblock = EAddr(EvHeadData, 28)
            Do While nextblock <> maxaddr
                Dim hrstime As String
                hrstime = ""
                nextblock = nextblock - blockaddr
                If nextblock > Eventdata.Count - 32 Then
                    Exit Do
                End If
                If Not (Eventdata(nextblock) = &H80) Then  ' need not to find waveform here'
                    Exit Do
                End If
                If zz > UBound(Blockaddrs) Then ReDim Preserve Blockaddrs(zz)
                Blockaddrs(zz) = nextblock
                zz = zz + 1
                ' For these blocks, channel A's time mark is at offsets 8 to 15. Channel B's
                ' is at 16 to 23 and is present only for type &HA0.
                hrstime = hrstime & sep & Edate(Eventdata(nextblock + 13), Eventdata(nextblock + 14), Eventdata(nextblock + 15))   'date (y/m/d)
                hrstime = hrstime & sep & Etime(Eventdata(nextblock + 12), Eventdata(nextblock + 11), Eventdata(nextblock + 10))   'time (h/m/s)
                hrstime = hrstime & sep & evalue(Eventdata(nextblock + 8), Eventdata(nextblock + 9), EvHeadData(12) And b0123)
                If (EvHeadData(6) And b4567) = b57 Then
                    hrstime = hrstime & sep & Edate(Eventdata(nextblock + 21), Eventdata(nextblock + 22), Eventdata(nextblock + 23))   'date (y/m/d)
                    hrstime = hrstime & sep & Etime(Eventdata(nextblock + 20), Eventdata(nextblock + 19), Eventdata(nextblock + 18))   'time (h/m/s)
                    hrstime = hrstime & sep & evalue(Eventdata(nextblock + 16), Eventdata(nextblock + 17), EvHeadData(12) And b4567)
                End If
                sw.writeline(hrstime)
                nextblock = EAddr(Eventdata, nextblock + 28)
            Loop
            ' Type &HA0 records carry channel B values after channel A. These header columns
            ' must match the extra loop below.
            If (EvHeadData(6) And b4567) = b57 Then
                sw.writeline("Continuous,,CH A,,,CH B")
                sw.writeline(",L,V,T,L,V,T")
            Else
                sw.writeline("Continuous,,CH A")
                sw.writeline(",L,V,T")
            End If

            offset0 = 256
            Dim testtime, currhour As Integer, v_resolution As Single, LL As Single
            Dim endhour, nowmins, hourscount As Integer
            Dim timethresh As Double, V_res, D_res As Single
            Dim currtime As Date
            Multiplier = evalue(0, 1, EvHeadData(12) And b0123)
            Multiplier_b = evalue(0, 1, EvHeadData(12) And b4567)
            timethresh = EvHeadData(13)
            currtime = CDate(Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21)))
            currhour = CInt(Val(Hex(EvHeadData(19))))

            If (Val(Hex(EvHeadData(16)))) = (Val(Hex(EvHeadData(36)))) Then
                'dates are good (so far)
                endhour = CInt(Val(Hex(EvHeadData(39))))
            Else
                endhour = CInt(Val(Hex(EvHeadData(39))) + 24)
            End If
            zz = 0
            Blockaddrs(zz) = &HE0
            Do
                'calculate number of minutes in the next hour
                If currhour = Val(Hex(EvHeadData(19))) Then
                    nowmins = CInt(60 * Val(Hex(EvHeadData(20))) + (Val(Hex(EvHeadData(21)))))
                Else
                    nowmins = 0
                End If
                If currhour = endhour Then
                    nowmins = CInt(60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - nowmins)
                    If nowmins <= 0 Then 'this is fudge in case of screwed bad data check after 26/10/2010
                        Exit Do
                    Else
                        hourscount = CInt(Int(nowmins / EvHeadData(13)))
                    End If
                Else
                    'Must be firs block of data
                    nowmins = 3600 - nowmins
                    hourscount = CInt(Int(nowmins / EvHeadData(13)))
                End If
                currhour = currhour + 1
                If currhour = endhour Then 'last hour of data  16/08/2011
                    LL = 0
                    LL = CInt((60 * Val(Hex(EvHeadData(40))) + (Val(Hex(EvHeadData(41))))))
                    If LL < timethresh Then
                        hourscount = hourscount - 1
                    End If
                End If

                offset0 = 32 + Blockaddrs(zz) ' this is first all event IMMEDIATE data)
                zz = zz + 1 'next address
                If hourscount <= 0 Then
                    Exit Do
                End If

                If (Eventdata(offset0) = &H80) And (Eventdata(offset0 + 1) = 1) Then
                    'this is the IMMEDIATE data count in rslt$(20)
                    DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                    Exit Do
                End If

                For jj = 1 To hourscount ' this is the number of waveforms each hour
                    Prtline = currtime.ToString("T")
                    currtime = DateAdd(DateInterval.Second, timethresh, currtime)

                    If (Eventdata(offset0) = &H80) And (Eventdata(offset0 + 1) = 1) Then
                        'this is the HOURLY data count in rslt$(20S
                        DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & hourscount, 2)
                        Exit Do
                    End If
                    For jjj = 1 To 3
                        Rangeval = ((&H8000L + 256 * Eventdata(offset0) + Eventdata(offset0 + 1)) Mod &H10000) - &H8000L
                        Rangeval = Rangeval * Multiplier
                        Prtline = Prtline & sep & CStr(Rangeval)
                        offset0 = offset0 + 2
                    Next

                    If (EvHeadData(6) And b4567) = b57 Then
                        'this event has 3 x A & B
                        For jjj = 1 To 3 'always 3 for 1 channel
                            Rangeval = ((&H8000L + 256 * Eventdata(offset0) + Eventdata(offset0 + 1)) Mod &H10000) - &H8000L
                            Rangeval = Rangeval * Multiplier_b
                            Prtline = Prtline & sep & CStr(Rangeval)
                            offset0 = offset0 + 2
                        Next
                    End If

                    If EvHeadData(6) And b3 Then    'this is now testmode only
                        ' version 7.42 testmode - display single raw channel data
                        If testmode = 1 Then
                            Rangeval = 256 * Eventdata(offset0) + Eventdata(offset0 + 1)
                            Prtline = Prtline & sep & CStr(Rangeval)
                        End If
                        offset0 = offset0 + 2
                    End If


                    sw.WriteLine(Prtline)

                Next 'jj

                ' A blank line ends each hour's block.
                sw.WriteLine("") '8849
            Loop Until (currhour > endhour)

        End If
ExportExitbad:
        ' Every branch, including the early exits and the botm jump, reaches this point, so
        ' the writer is flushed and closed.
        sw.Close()
    End Sub
End Class
