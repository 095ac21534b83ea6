' Writes one recorded event, held in the header array EvHeadData and the record array Eventdata,
' to a comma-separated text file, and for one event kind to a second file as well. Each file
' starts with label,value header rows and an optional GPS row. A body follows, chosen by the type
' bits of header byte 6: either raw waveform samples, or a list of hourly summary records followed
' by the periodic readings taken in each hour. The summary list is walked through links stored in
' the data, and it collects each record's start index. The hour-by-hour loop later uses those
' indices to find that hour's readings, so the list must be read before the readings. Units,
' dates, times and scaling come from helper functions such as EUnits, Edate, Etime and evalue.
Imports System.IO
Imports Vib9000.Util1
Partial Public Class Multi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' fnfilename is untyped and is overwritten, not appended to; it is reassigned further down
    ''' when a second file is written. EvHeadData, Eventdata, testmode and eGPS must already hold
    ''' the loaded event.
    ''' </summary>
    Private Sub ExportEvent(ByVal fnfilename)
        Dim debugging As Integer
        Dim svfs As StreamWriter
        Dim EventString As String
        Dim Sep As String = ","
        Dim y As String
        Dim utr As Byte

        debugging = 0

        Call DisplayError("", 0)
        EventString = "V9000"
        ' WriteAllText adds no line break, so the first header row written through svfs continues
        ' this line. That row starts with the separator, giving a first line of the form
        ' V9000,<number>.
        My.Computer.FileSystem.WriteAllText(fnfilename, EventString, False)
        ' The writer appends, so the V9000 tag written just above stays at the start of the file.
        svfs = My.Computer.FileSystem.OpenTextFileWriter(fnfilename, True)

        'standard file header
        Dim Outhead As String
        Outhead = ""
        Dim Outhead2 As String
        Dim HrOnly As Int16
        Dim Location As String
        Location = ""
        Dim ThePtr As Int32
        Dim LocationString As String
        Dim I, J As Int32
        Dim v1 As Single
        Dim Nsamples As Int32
        Dim Scale1, Scale2 As Single
        Dim J1 As Int32
        Dim VDVCumAddr, VDVCumAddr2, MxOLAddr As UInt32
        Dim NumChans As Int32
        Dim DateHr As Int32
        Dim TimeHr As Int32
        Dim SeCount As Int32
        Dim SecondCount As Double
        Dim HourTime, NxtHourTime As Date
        Dim HrOffset As Int32
        Dim HrCont As Int32
        Dim ConMo As Int32
        Dim HrOffsetTime As Int32
        Dim HalfHrCont As Int32
        Dim SampRate As Double
        Dim FirstHalfHr As Int32
        Dim VDVZ As Double
        Dim VDVX As Double
        Dim VDVY As Double
        Dim LocAddr As Int32
        Dim Icount As Int32
        Dim y2 As String

        'Applying Appropriate Event Title based upon Event Type-------------------------------------------------------------------------------------
        utr = EvHeadData(6) And b4567

        Select Case utr
            Case b4, b5, b6, b47, b57, b457, b567 'Standard waveform or PVS/ No linear Unit conversion performed
            Case Else

        End Select

        ' ********** Standard File Header *********************************************************************************************
        'Heading information Style there SVFS receives all the data found in The File Header
        'Event Info----------------------------------------------------------------------------------------------------------------------------
        For J = 1 To 8
            Select Case J
                Case 1 'Event Number as a float 
                    EventString = ""
                    ' Bytes 4 and 5 form one 16-bit number, low byte first: &H2C and &H01 give 44
                    ' + 256 = 300.
                    EventString = EventString + Sep + (CStr((EvHeadData(4)) + (EvHeadData(5) * 256)))
                Case 2 'Event Number as Integer 
                    EventString = "Event No."
                    ' Same low-byte-first pairing on bytes 2 and 3.
                    EventString = EventString + Sep + (CStr((EvHeadData(2)) + (EvHeadData(3) * 256)))
                Case 3 'Event Type
                    EventString = "Event Type"
                    EventString = EventString + Sep & Etype(EvHeadData(6))
                Case 4 'Units
                    EventString = "Units" + Sep
                    ' The low nibble of byte 12 is the first channel's unit code; EUnits takes the
                    ' text so far and a code, and its result replaces the text.
                    EventString = EUnits(EventString, EvHeadData(12) And b0123)
                    ' A second unit, from the high nibble, is added only when bit 7 is set and the
                    ' type is not b457; in a b457 waveform the channel B values are read but not
                    ' written.
                    If ((EvHeadData(6) And b7) <> 0) Then
                        If ((EvHeadData(6) And b4567) <> b457) Then
                            EventString = EventString + Sep
                            EventString = EUnits(EventString, EvHeadData(12) And b4567)
                        End If
                    End If
                Case 5 'Starting Date as a string
                    EventString = "Start Date"
                    EventString = EventString + Sep & Edate(EvHeadData(16), EvHeadData(17), EvHeadData(18))
                Case 6 'Starting Time as a string
                    EventString = "Start Time"
                    EventString = EventString + Sep & Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                Case 7 'Ending Time as a string
                    EventString = ""
                    ' The end time row is written only when bit 5 or 6 is set; otherwise
                    ' EventString stays empty and the row is skipped.
                    If ((EvHeadData(6) And b56) <> 0) Then
                        EventString = "End Time"
                        EventString = EventString + Sep & Etime(EvHeadData(39), EvHeadData(40), EvHeadData(41))
                    End If
                Case 8 'Location
                    LocationString = ""
                    ' Bytes 64 to 79 are turned into 16 characters one by one. If byte 64 is &HFF,
                    ' no characters are read and the row is just "Location,".
                    If ((EvHeadData(64) <> &HFF)) Then
                        For LocAddr = 64 To 80 - 1
                            LocationString = LocationString & Chr(EvHeadData(LocAddr))
                        Next
                    End If
                    EventString = "Location"
                    EventString = EventString + Sep + LocationString
                Case Else
            End Select
            If EventString <> "" Then
                svfs.WriteLine(EventString)
            End If
        Next
        svfs.WriteLine("") ' get a blank line between file header and waveform data file

        ' Byte 192 set to &HFF means there is no GPS block; then neither the GPS row nor its blank
        ' line is written.
        If ((EvHeadData(192) <> &HFF)) Then
            ' this is an event with the GPS attachment. Output the position
            If (EvHeadData(192) And b3) = b3 Then
                EventString = "GPS" & Sep
                ' A minus sign goes in front of a south latitude or west longitude so the exported
                ' numbers carry the hemisphere; llsplit is given 2 for latitude and 3 for
                ' longitude.
                If (eGPS("ns") = "S") Then EventString += "-"
                EventString = EventString & llsplit(eGPS("lat"), 2) & Sep
                If (eGPS("we") = "W") Then EventString += "-"
                EventString = EventString & llsplit(eGPS("long"), 3)
                svfs.WriteLine(EventString)
            End If

            svfs.WriteLine("") ' get a blank line between file header and waveform data file
        End If
        ' ************************ Waveforms Most common Default at start of file ********************************************
        HrOnly = 0

        ' Only the types b4, b47 and b457 get the raw-waveform layout; every other type goes to
        ' the logged layouts in the Else branch.
        Select Case EvHeadData(6) And b4567
            Case b4, b47, b457
                HrOnly = 1
        End Select

        If HrOnly = 1 Then
            If ((EvHeadData(6) And b4) = b4) Then
                'Display Channel A----------------------------------------------------------------------------------------------------
                y = "time"
                y2 = "seconds"
                ' Two heading rows are built together: names in y, and in y2 a "seconds" column
                ' and one column per axis of each channel.
                y += Sep & Sep & "Channel A" & Sep
                y2 += Sep & "L" & Sep & "V" & Sep & "T"
                If (EvHeadData(6) And b4567) = b47 Then
                    y += Sep & Sep & "Channel B" & Sep
                    y2 += Sep & "L" & Sep & "V" & Sep & "T"
                End If
                If (EvHeadData(6) And b2) = b2 Then
                    y += Sep + "Air OP"
                    y2 += Sep + "Pa"
                End If
                If (EvHeadData(6) And b3) = b3 Then
                    If (testmode = 1) Then
                        If (debugging = 1) Then
                            y += Sep + "reading"
                            y2 += Sep + "counter"
                        End If
                    End If
                End If
                svfs.WriteLine(y)
                svfs.WriteLine(y2)
                ' NumChans must match the number of 2-byte values read per row below (three for A,
                ' three for B when present, air, counter), or Nsamples and ThePtr drift apart.
                NumChans = EChanCount(EvHeadData(6))
                ' Bytes 32-33 hold a count of 256-byte blocks, low byte first. One block is the
                ' header, and each sample takes two bytes per channel. Example: 11 blocks and 8
                ' channels give 10 * 256 / 16 = 160 samples. A part sample left at the end is not
                ' counted.
                Nsamples = ((EvHeadData(32) + (EvHeadData(33) * 256) - 1) * 256) \ (NumChans * 2)
                'Data Conversion
                ThePtr = 256
                ' this value represent a single off value
                Scale1 = evalue(0, 1, EvHeadData(12) And b0123)
                ' Scale2 is the channel B value for a raw count of 1, using the high nibble of
                ' byte 12.
                Scale2 = evalue(0, 1, EvHeadData(12) And b4567)
                'Output Results
                For I = 0 To Nsamples - 1
                    ' The time column is the row index divided by 1000, so row 1500 is written as
                    ' 1.5.
                    Outhead = CStr(I / 1000)
                    ' The byte pair &H80,&H02 marks the end of the data. Meeting it before
                    ' Nsamples rows are written shows a message and stops the body early; the file
                    ' is still closed normally.
                    If Eventdata(ThePtr) = &H80 And Eventdata(ThePtr + 1) = &H2 Then
                        'ok this is a end marker
                        MsgBox("Unexpected end marker at record " & I, MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2)
                        Exit For
                    End If
                    For J = 1 To 3
                        ' The two bytes form a big-endian 16-bit value and are turned into a
                        ' signed one. &HFF,&HFE gives 65534 + 32768 = 98302, which mod 65536 is
                        ' 32766; minus 32768 that is -2. &H00,&H05 gives 5.
                        v1 = (32768 + (256 * Eventdata(ThePtr)) + (Eventdata(ThePtr + 1))) Mod 65536 - 32768
                        v1 = v1 * Scale1
                        Outhead = Outhead + Sep + CStr(v1)
                        ThePtr = ThePtr + 2
                    Next J 'channel A

                    ' Channel B is read for both b47 and b457. Only b47 writes it, but ThePtr
                    ' still moves 6 bytes so the next value lines up.
                    If ((EvHeadData(6) And b4567) = b47) Or ((EvHeadData(6) And b4567) = b457) Then
                        For J = 1 To 3
                            v1 = (32768 + (256 * Eventdata(ThePtr)) + Eventdata(ThePtr + 1)) Mod 65536 - 32768
                            If ((EvHeadData(6) And b4567) <> b457) Then
                                v1 = v1 * Scale2
                                Outhead = Outhead + Sep + CStr(v1)
                            End If
                            ThePtr = ThePtr + 2
                        Next J 'channel  B
                    End If
                    If ((EvHeadData(6) And b2) = b2) Then
                        v1 = (32768 + (256 * Eventdata(ThePtr)) + Eventdata(ThePtr + 1)) Mod 65536 - 32768
                        ' Air overpressure uses a fixed 0.1 per count, so a raw 123 is written as
                        ' 12.3.
                        v1 = (0.1 * v1)
                        Outhead = Outhead + Sep + CStr(v1)
                        ThePtr = ThePtr + 2
                    End If
                    ' The counter word is read only in test mode and written only when debugging
                    ' is 1. ThePtr steps over it whenever bit 3 is set, so the row length stays
                    ' right.
                    If ((EvHeadData(6) And b3) = b3) Then
                        If (testmode = 1) Then
                            v1 = (256 * Eventdata(ThePtr)) + (Eventdata(ThePtr + 1))
                            If (debugging = 1) Then
                                Outhead = Outhead + Sep + CStr(v1)
                            End If
                        End If
                        ThePtr = ThePtr + 2
                    End If
                    svfs.WriteLine(Outhead)
                Next
            End If 'End channel a
            svfs.WriteLine("")
        Else
            ' IF THE EVENT IS NOT A WAVE FORM --------------------------------------------------------------------------
            '********************** Immediate Periodic ***********************************************************************
            If ((EvHeadData(6) And b45) = b45) Then 'Check only for type byte bits
                'Event Type is IMmediate Periodic
                Outhead = EUnits("Date,Max Event Time,Cont.", EvHeadData(12) And b4567)
                svfs.WriteLine(Outhead)
                Dim faraddr() As UInt32
                ' faraddr gets slots 0 to 25; the loop below fills them from 1.
                ReDim faraddr(25)
                I = 1
                MxOLAddr = &H7F800000
                ' 255 + 65280 + 16711680 is &HFFFFFF, so MxOLAddr ends up as &H807FFFFF; a link
                ' equal to it ends the summary list.
                MxOLAddr = MxOLAddr + 255 + 65280 + 16711680
                ' The value read at byte 24 is the base the links are measured from. The value at
                ' byte 28 is the first link.
                VDVCumAddr = EAddr(EvHeadData, 24)
                VDVCumAddr2 = EAddr(EvHeadData, 28)
                'Output Immediate Periodic
                Do Until VDVCumAddr2 = MxOLAddr
                    Outhead = ""
                    ' Links are stored as absolute values, so the base is taken off to get an
                    ' index into Eventdata; a base of &H1000 and a link of &H1200 give index 512.
                    VDVCumAddr2 = VDVCumAddr2 - VDVCumAddr
                    ' A link to a 32-byte record not wholly in Eventdata, or a record that does not
                    ' start with &H80, ends the summary list early. Nothing else reports it.
                    If (VDVCumAddr2 > Eventdata.Count - 32) Then
                        Exit Do
                    End If
                    If (Eventdata(VDVCumAddr2) <> &H80) Then
                        Exit Do
                    End If
                    ' Record start indices go in slots 1 on, so the hour loop can revisit them; the
                    ' array grows for a recording of more than 25 hours. Slot 0 is set to &HE0
                    ' afterwards.
                    If I > UBound(faraddr) Then ReDim Preserve faraddr(I)
                    faraddr(I) = VDVCumAddr2
                    I = I + 1
                    ' In each 32-byte summary record, bytes 21 to 23 hold the date and bytes 20,
                    ' 19, 18 the time, passed in that order. Bytes 16 and 17 hold the maximum
                    ' value.
                    Outhead = Outhead + Sep & Edate(Eventdata(VDVCumAddr2 + 21), Eventdata(VDVCumAddr2 + 22), Eventdata(VDVCumAddr2 + 23))
                    Outhead = Outhead + Sep & Etime(Eventdata(VDVCumAddr2 + 20), Eventdata(VDVCumAddr2 + 19), Eventdata(VDVCumAddr2 + 18))
                    Outhead = Outhead + Sep & evalue(Eventdata(VDVCumAddr2 + 16), Eventdata(VDVCumAddr2 + 17), EvHeadData(12) And b4567)
                    svfs.WriteLine(Outhead)
                    ' Bytes 28 and on of the record hold the link to the next record, which goes
                    ' through the same base subtraction on the next pass.
                    VDVCumAddr2 = EAddr(Eventdata, VDVCumAddr2 + 28)
                Loop
                svfs.WriteLine("")
                Outhead = EUnits(",,Cont.", EvHeadData(12) And b4567)
                svfs.WriteLine(Outhead)
                svfs.WriteLine(",L,V,T")
                ThePtr = 256 ' data starts after file header 
                ' The rows are channel B's, as are the labels and hour peaks above.
                Scale1 = evalue(0, 1, EvHeadData(12) And b4567)
                'output Data
                SecondCount = EvHeadData(13)
                HourTime = Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                ' Hour, minute and second bytes are BCD. Hex then Val reads the hex digits as a
                ' decimal number, so &H23 becomes 23, not 35.
                HrOffset = Val(Hex(EvHeadData(19)))
                ' Byte 16 of the start date is compared with byte 36. When they match, the loop
                ' runs to end hour byte 39; otherwise the end is on the next day, 24 hours on.
                If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                    HrOffsetTime = Val(Hex(EvHeadData(39)))
                Else
                    HrOffsetTime = Val(Hex(EvHeadData(39))) + 24
                End If

                VDVCumAddr = 0
                ' Slot 0 holds &HE0 = 224, so the first hour's readings start at 224 + 32 = 256,
                ' just after the header. Each later hour starts 32 bytes past its own summary
                ' record.
                faraddr(VDVCumAddr) = &HE0
                Do
                    ' Only in the start hour is the offset into the hour (minutes and seconds)
                    ' counted; later hours start at offset 0.
                    If HrOffset = Val(Hex(EvHeadData(19))) Then
                        SeCount = 60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21)))
                    Else
                        SeCount = 0
                    End If

                    ' Example with a 10 s step: start 10:15:00 gives 900 s, so hour 10 gets (3600
                    ' - 900) / 10 = 270 rows. If the end is 12:40:00, hour 12 gets 2400 / 10 = 240
                    ' rows. Start and end in one hour, 10:15 to 10:40, give (2400 - 900) / 10 =
                    ' 150.
                    If HrOffset = HrOffsetTime Then
                        SeCount = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - SeCount
                        If SeCount <= 0 Then
                            Exit Do
                        End If
                        HrCont = Int(SeCount / EvHeadData(13))
                    Else
                        SeCount = 3600 - SeCount
                        HrCont = Int(SeCount / EvHeadData(13))
                    End If
                    HrOffset = HrOffset + 1
                    ' When the next hour is the end hour and the end minutes:seconds are less than
                    ' one step, the current hour loses a row. An end of 12:00:05 with a 10 s step
                    ' gives hour 11 359 rows, and hour 12 then gets Int(0.5) = 0 rows and the loop
                    ' stops.
                    If HrOffset = HrOffsetTime Then
                        ConMo = 0
                        ConMo = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41)))
                        If (ConMo < SecondCount) Then
                            HrCont = HrCont - 1
                        End If
                    End If
                    ' VDVCumAddr now counts hours and indexes faraddr, no longer holding the link
                    ' base.
                    Icount = 32 + faraddr(VDVCumAddr)
                    VDVCumAddr = VDVCumAddr + 1
                    If HrCont <= 0 Then
                        Exit Do
                    End If
                    ' &H80,&H01 at the start of an hour's readings is a record header, not a
                    ' reading, so the export reports it and stops.
                    If (Eventdata(Icount) = &H80) And (Eventdata(Icount + 1) = &H1) Then
                        'Program will read this as Unexpected hour block Wrong Iteration
                        Call DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                        Exit Do
                    End If
                    For J1 = 1 To HrCont
                        ' "T" is the long time pattern of the current culture, so the form of this
                        ' column follows the PC's settings.
                        Outhead = HourTime.ToString("T")
                        NxtHourTime = DateAdd(DateInterval.Second, SecondCount, HourTime)
                        HourTime = NxtHourTime
                        ' This check runs again on every row, because Icount moves on through the
                        ' hour.
                        If (Eventdata(Icount) = &H80) And (Eventdata(Icount + 1) = &H1) Then
                            Call DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & HrCont, 2)
                            Exit Do
                        End If
                        ' Three signed readings per row, converted the same way as the waveform
                        ' samples, 2 bytes each.
                        For J = 1 To 3
                            v1 = (32768 + (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))) Mod 65536 - 32768
                            v1 = v1 * Scale1
                            Outhead = Outhead + Sep + CStr(v1)
                            Icount = Icount + 2
                        Next J
                        ' The counter word is written only in test mode but always skipped when
                        ' bit 3 is set, keeping Icount on the row boundary.
                        If ((EvHeadData(6) And b3) = b3) Then
                            If (testmode = 1) Then
                                v1 = (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))
                                Outhead = Outhead + Sep + CStr(v1)
                            End If
                            Icount = Icount + 2
                        End If
                        svfs.WriteLine(Outhead)
                    Next
                Loop Until HrOffset > HrOffsetTime
            Else
                ' Among bits 4 to 6, only bit 5 may be set; bit 7 then selects the two-channel
                ' form b57.
                If ((EvHeadData(6) And b456) = b5) Then  '&H70= 0111 0000
                    If ((EvHeadData(6) And b4567) = b57) Then
                        Outhead = EUnits("Date,Max Event Time,Cont. A", EvHeadData(12) And b0123) & EUnits("Date,Max Event Time,Cont. B", EvHeadData(12) And b4567)
                        svfs.WriteLine(Outhead)
                    Else
                        Outhead = EUnits("Date,Max Event Time,Cont.", EvHeadData(12) And b0123)
                        svfs.WriteLine(Outhead)
                    End If
                    Dim VDVCumAddrArr() As UInt32
                    ' VDVCumAddrArr does for this layout what faraddr does above: slot 0 is set
                    ' later and record starts go in slots 1 on.
                    ReDim VDVCumAddrArr(25)
                    I = 1
                    MxOLAddr = &H7F800000
                    MxOLAddr = MxOLAddr + 255 + 65280 + 16711680
                    VDVCumAddr = EAddr(EvHeadData, 24)
                    VDVCumAddr2 = EAddr(EvHeadData, 28)
                    'Output Immediate Periodic
                    Do Until VDVCumAddr2 = MxOLAddr
                        Outhead = ""
                        VDVCumAddr2 -= VDVCumAddr
                        If (VDVCumAddr2 > Eventdata.Count - 32) Then
                            Exit Do
                        End If
                        If (Eventdata(VDVCumAddr2) <> &H80) Then
                            Exit Do
                        End If
                        If I > UBound(VDVCumAddrArr) Then ReDim Preserve VDVCumAddrArr(I)
                        VDVCumAddrArr(I) = VDVCumAddr2
                        I = I + 1
                        ' Channel A's date, time and maximum are at bytes 13 to 15, 12 to 10 and 8
                        ' to 9 of the record, laid out like channel B's at 21 to 23, 20 to 18 and
                        ' 16 to 17.
                        Outhead = Outhead + Sep & Edate(Eventdata(VDVCumAddr2 + 13), Eventdata(VDVCumAddr2 + 14), Eventdata(VDVCumAddr2 + 15))
                        Outhead = Outhead + Sep & Etime(Eventdata(VDVCumAddr2 + 12), Eventdata(VDVCumAddr2 + 11), Eventdata(VDVCumAddr2 + 10))
                        Outhead = Outhead + Sep & evalue(Eventdata(VDVCumAddr2 + 8), Eventdata(VDVCumAddr2 + 9), EvHeadData(12) And b0123)
                        ' Channel B's summary columns are added only for b57, so a one-channel row
                        ' has three fields after the leading separator.
                        If (EvHeadData(6) And b4567) = b57 Then
                            Outhead = Outhead + Sep & Edate(Eventdata(VDVCumAddr2 + 21), Eventdata(VDVCumAddr2 + 22), Eventdata(VDVCumAddr2 + 23))
                            Outhead = Outhead + Sep & Etime(Eventdata(VDVCumAddr2 + 20), Eventdata(VDVCumAddr2 + 19), Eventdata(VDVCumAddr2 + 18))
                            Outhead = Outhead + Sep & evalue(Eventdata(VDVCumAddr2 + 16), Eventdata(VDVCumAddr2 + 17), EvHeadData(12) And b4567)
                        End If
                        svfs.WriteLine(Outhead)
                        VDVCumAddr2 = EAddr(Eventdata, VDVCumAddr2 + 28)
                    Loop
                    svfs.WriteLine("")
                    If (EvHeadData(6) And b4567) = b57 Then
                        Outhead = EUnits(",,Cont. A", EvHeadData(12) And b0123) & EUnits(",,,Cont. B", EvHeadData(12) And b4567)
                        svfs.WriteLine(Outhead)
                        svfs.WriteLine(",L,V,T")
                    Else
                        Outhead = EUnits(",,Cont.", EvHeadData(12) And b0123)
                        svfs.WriteLine(Outhead)
                        svfs.WriteLine(",L,V,T")
                    End If
                    ThePtr = 256 ' data starts after file header 
                    ' Each channel is scaled by its own unit nibble: Scale1 for A, Scale2 for B.
                    Scale1 = evalue(0, 1, EvHeadData(12) And b0123)
                    Scale2 = evalue(0, 1, EvHeadData(12) And b4567)
                    'output Data
                    SecondCount = EvHeadData(13)
                    HourTime = Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                    HrOffset = Val(Hex(EvHeadData(19)))
                    If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                        HrOffsetTime = Val(Hex(EvHeadData(39)))
                    Else
                        HrOffsetTime = Val(Hex(EvHeadData(39))) + 24
                    End If

                    VDVCumAddr = 0
                    ' Same &HE0 start as in the layout above, so the first hour's rows begin at
                    ' byte 256.
                    VDVCumAddrArr(VDVCumAddr) = &HE0
                    Do
                        If HrOffset = Val(Hex(EvHeadData(19))) Then
                            SeCount = 60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21)))
                        Else
                            SeCount = 0
                        End If

                        If HrOffset = HrOffsetTime Then
                            SeCount = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - SeCount
                            If SeCount <= 0 Then
                                Exit Do
                            End If
                            HrCont = Int(SeCount / EvHeadData(13))
                        Else
                            SeCount = 3600 - SeCount
                            HrCont = Int(SeCount / EvHeadData(13))
                        End If
                        HrOffset = HrOffset + 1
                        If HrOffset = HrOffsetTime Then
                            ConMo = 0
                            ConMo = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41)))
                            If (ConMo < SecondCount) Then
                                HrCont = HrCont - 1
                            End If
                        End If
                        Icount = 32 + VDVCumAddrArr(VDVCumAddr)
                        VDVCumAddr = VDVCumAddr + 1
                        If HrCont <= 0 Then
                            Exit Do
                        End If
                        If (Eventdata(Icount) = &H80) And (Eventdata(Icount + 1) = &H1) Then
                            'Program will read this as Unexpected hour block Wrong Iteration
                            Call DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                            Exit Do
                        End If
                        For J1 = 1 To HrCont
                            Outhead = HourTime.ToString("T")
                            NxtHourTime = DateAdd(DateInterval.Second, SecondCount, HourTime)
                            HourTime = NxtHourTime
                            If (Eventdata(Icount) = &H80) And (Eventdata(Icount + 1) = &H1) Then
                                Call DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & HrCont, 2)
                                Exit Do
                            End If
                            For J = 1 To 3
                                v1 = (32768 + (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))) Mod 65536 - 32768
                                v1 = v1 * Scale1
                                Outhead = Outhead + Sep + CStr(v1)
                                Icount = Icount + 2
                            Next J
                            ' For b57 each row holds six readings, A then B, 12 bytes, before the
                            ' optional counter word.
                            If (EvHeadData(6) And b4567) = b57 Then
                                For J = 1 To 3
                                    v1 = (32768 + (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))) Mod 65536 - 32768
                                    v1 = v1 * Scale2
                                    Outhead = Outhead + Sep + CStr(v1)
                                    Icount = Icount + 2
                                Next J
                            End If
                            If ((EvHeadData(6) And b3) = b3) Then
                                If (testmode = 1) Then
                                    v1 = (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))
                                    Outhead = Outhead + Sep + CStr(v1)
                                End If
                                Icount = Icount + 2
                            End If
                            svfs.WriteLine(Outhead)
                        Next
                    Loop Until HrOffset > HrOffsetTime
                Else
                    ' Bit 6 selects the VDV layout, reached only when the two layouts above did
                    ' not match.
                    If ((EvHeadData(6) And b6) = b6) Then
                        ' Byte 14 being zero picks the 8-hour label, and any other value the
                        ' 16-hour one; the values themselves come from the same bytes either way.
                        If ((EvHeadData(14) And &HFF) = 0) Then
                            Outhead = EUnits(",,,8 Hour VDV", EvHeadData(12) And b0123)
                        Else
                            Outhead = EUnits(",,,16 Hour VDV", EvHeadData(12) And b0123)
                        End If
                        Outhead = EUnits(Outhead + ",,,Event VDV", EvHeadData(12) And b0123)
                        svfs.WriteLine(Outhead)
                        svfs.WriteLine(",,X,Y,Z,X,Y,Z")
                        Outhead = ",,"
                        ' Six values, the long-period and then the event values for each axis,
                        ' come from header bytes 44 to 55. Each pair is passed with its
                        ' higher-indexed byte first and a fixed unit code 8, then formatted by
                        ' Eformat.
                        Outhead = Outhead & Eformat(evalue(EvHeadData(45), EvHeadData(44), CByte(8)))
                        Outhead = Outhead + "," & Eformat(evalue(EvHeadData(47), EvHeadData(46), CByte(8)))
                        Outhead = Outhead + "," & Eformat(evalue(EvHeadData(49), EvHeadData(48), CByte(8)))
                        Outhead = Outhead + "," & Eformat(evalue(EvHeadData(51), EvHeadData(50), CByte(8)))
                        Outhead = Outhead + "," & Eformat(evalue(EvHeadData(53), EvHeadData(52), CByte(8)))
                        Outhead = Outhead + "," & Eformat(evalue(EvHeadData(55), EvHeadData(54), CByte(8)))
                        svfs.WriteLine(Outhead)
                        svfs.WriteLine("")
                        ' Two heading groups share one row: three columns of each hour's values,
                        ' then three of the running totals.
                        Outhead = EUnits(",,,1 Hour VDV", EvHeadData(12) And b0123) & EUnits(",,,Cumulative VDV", EvHeadData(12) And b0123)
                        svfs.WriteLine(Outhead)
                        svfs.WriteLine("Date,Time,X,Y,Z,X,Y,Z")
                        Dim VDVCumAddrArr() As UInt32
                        ReDim VDVCumAddrArr(25)
                        I = 1
                        ' The running totals start at zero and build up across the summary records
                        ' in list order.
                        VDVZ = 0
                        VDVX = 0
                        VDVY = 0
                        MxOLAddr = &H7F800000
                        MxOLAddr = MxOLAddr + 255 + 65280 + 16711680
                        VDVCumAddr = EAddr(EvHeadData, 24)
                        VDVCumAddr2 = EAddr(EvHeadData, 28)
                        Do Until VDVCumAddr2 = MxOLAddr
                            Outhead = ""
                            VDVCumAddr2 = VDVCumAddr2 - VDVCumAddr
                            If (VDVCumAddr2 > Eventdata.Count - 32) Then
                                Exit Do
                            End If
                            If (Eventdata(VDVCumAddr2) <> &H80) Then
                                Exit Do
                            End If
                            If I > UBound(VDVCumAddrArr) Then ReDim Preserve VDVCumAddrArr(I)
                            VDVCumAddrArr(I) = VDVCumAddr2
                            I = I + 1
                            ' This record layout puts the hour and minute at bytes 14 and 15; the
                            ' seconds are passed as 0.
                            Outhead = Edate(Eventdata(VDVCumAddr2 + 21), Eventdata(VDVCumAddr2 + 22), Eventdata(VDVCumAddr2 + 23))
                            Outhead = Outhead + Sep & Etime(Eventdata(VDVCumAddr2 + 14), Eventdata(VDVCumAddr2 + 15), 0)
                            ' Three hourly values, each a byte pair passed with the higher-indexed
                            ' byte first, at bytes 9/8, 11/10 and 13/12.
                            Outhead = Outhead + Sep & evalue(Eventdata(VDVCumAddr2 + 9), Eventdata(VDVCumAddr2 + 8), EvHeadData(12) And b0123)
                            Outhead = Outhead + Sep & evalue(Eventdata(VDVCumAddr2 + 11), Eventdata(VDVCumAddr2 + 10), EvHeadData(12) And b0123)
                            Outhead = Outhead + Sep & evalue(Eventdata(VDVCumAddr2 + 13), Eventdata(VDVCumAddr2 + 12), EvHeadData(12) And b0123)

                            ' EVDVPow folds each hour's value into a running total, and EVDVRoot
                            ' turns that total into the cumulative figure written with three
                            ' decimals. The three totals follow the same byte pairs, in the same
                            ' order, as the hourly columns.
                            VDVZ = EVDVPow(VDVZ, Eventdata(VDVCumAddr2 + 9), Eventdata(VDVCumAddr2 + 8))
                            Outhead = Outhead + Sep + Format(EVDVRoot(VDVZ), "####.###")
                            VDVY = EVDVPow(VDVY, Eventdata(VDVCumAddr2 + 11), Eventdata(VDVCumAddr2 + 10))
                            Outhead = Outhead + Sep + Format(EVDVRoot(VDVY), "####.###")
                            VDVX = EVDVPow(VDVX, Eventdata(VDVCumAddr2 + 13), Eventdata(VDVCumAddr2 + 12))
                            Outhead = Outhead + Sep + Format(EVDVRoot(VDVX), "####.###")
                            svfs.WriteLine(Outhead)
                            VDVCumAddr2 = EAddr(Eventdata, VDVCumAddr2 + 28)
                        Loop
                        svfs.WriteLine("")
                        Outhead = ",,VDV"
                        Outhead = EUnits(Outhead, EvHeadData(12) And b0123)
                        svfs.WriteLine(Outhead)
                        svfs.WriteLine(",X,Y,Z")
                        ThePtr = 256 ' data starts after file header 
                        ' FirstHalfHr is a fixed 30-second step between rows, not the byte 13
                        ' interval used by the other layouts.
                        FirstHalfHr = 30
                        HourTime = Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                        DateHr = Val(Hex(EvHeadData(19)))
                        If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                            TimeHr = Val(Hex(EvHeadData(39)))
                        Else
                            TimeHr = Val(Hex(EvHeadData(39))) + 24
                        End If
                        VDVCumAddr = 0
                        VDVCumAddrArr(VDVCumAddr) = &HE0
                        Do
                            If DateHr = Val(Hex(EvHeadData(19))) Then
                                SeCount = 60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21)))
                            Else
                                SeCount = 0
                            End If

                            If DateHr = TimeHr Then
                                SeCount = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - SeCount
                                If SeCount <= 0 Then Exit Do
                                ' HalfHrCont is an Integer, so the Double quotient is rounded to
                                ' nearest, not cut off. 905 s gives 30.17 - 1 = 29.17, which
                                ' becomes 29. In the end hour one row fewer is taken.
                                HalfHrCont = SeCount / FirstHalfHr - 1
                            Else
                                SeCount = 3600 - SeCount
                                ' 3600 - 15 = 3585 gives 119.5, which rounds to the even 120.
                                HalfHrCont = SeCount / FirstHalfHr
                            End If

                            DateHr += 1
                            Icount = 32 + VDVCumAddrArr(VDVCumAddr)
                            VDVCumAddr += 1
                            If HalfHrCont <= 0 Then Exit Do
                            If (Eventdata(Icount) = &H80) And (Eventdata(Icount + 1) = &H1) Then
                                'Program will read this as Unexpected hour block Wrong Iteration
                                Call DisplayError("Export: Data Processing Error - Immediate Hour Block", 2)
                                Exit Do
                            End If
                            For J1 = 1 To HalfHrCont
                                Outhead = HourTime.ToString("HH:mm:ss")
                                NxtHourTime = DateAdd(DateInterval.Second, FirstHalfHr, HourTime)
                                HourTime = NxtHourTime
                                If (Eventdata(Icount) = &H80) And (Eventdata(Icount + 1) = &H1) Then
                                    Call DisplayError("Export: Data Processing Error - Unexpected Hour Block at record " & HalfHrCont, 2)
                                    Exit Do
                                End If

                                For J = 1 To 3
                                    v1 = (32768 + (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))) Mod 65536 - 32768
                                    ' These readings use a fixed 0.001 per count instead of the
                                    ' unit scale.
                                    v1 = 0.001 * v1
                                    Outhead = Outhead + Sep + CStr(v1)
                                    Icount = Icount + 2
                                Next J
                                If ((EvHeadData(6) And b3) = b3) Then
                                    If (testmode = 1) Then
                                        v1 = (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))
                                        Outhead = Outhead + Sep + CStr(v1)
                                    End If
                                    Icount = Icount + 2
                                End If
                                svfs.WriteLine(Outhead)
                            Next
                        Loop Until DateHr > TimeHr
                        ' When bit 5 is set as well, the channel B readings go to a second file.
                        If (EvHeadData(6) And b5) = b5 Then
                            svfs.Close()
                            ' The last four characters of the name are replaced, so "event.csv"
                            ' becomes "eventa.csv"; the code expects a four-character extension.
                            fnfilename = Mid(fnfilename, 1, Len(fnfilename) - 4) & "a.csv"
                            MsgBox(fnfilename)
                            EventString = "V9000"
                            My.Computer.FileSystem.WriteAllText(fnfilename, EventString, False)
                            ' Same two-step start as the first file: the V9000 tag without a line
                            ' break, then an appending writer.
                            svfs = My.Computer.FileSystem.OpenTextFileWriter(fnfilename, True)
                            '         ******************End of Half hr waveforms and half hr VDV data***********************************
                            '         **********Standard file Header**********************************************************************
                            Outhead = ""
                            Outhead2 = ""
                            ' The header repeats the first file's rows, except that the end time
                            ' is written in every case and both unit nibbles are given.
                            For J = 1 To 8
                                Select Case J
                                    Case 1 'Event Number as a float 
                                        ' As in the first file, this row starts with the
                                        ' separator, so it joins the V9000 tag.
                                        Outhead = Sep + (CStr((EvHeadData(4)) + (EvHeadData(5) * 256)))
                                    Case 2 'Event Number as Integer 
                                        Outhead = "Event No"
                                        Outhead = Outhead + Sep + (CStr((EvHeadData(2)) + (EvHeadData(3) * 256)))
                                    Case 3 'Event Type
                                        Outhead = "Event Type"
                                        Outhead = Outhead + Sep & Etype(EvHeadData(6))
                                    Case 4 'Units
                                        Outhead = "Units" + Sep
                                        Outhead = EUnits(Outhead, EvHeadData(12) And b0123)
                                        Outhead = Outhead + Sep
                                        Outhead = EUnits(Outhead, EvHeadData(12) And b4567)
                                    Case 5 'Starting Date as a string
                                        Outhead = "Start Date"
                                        Outhead = Outhead + Sep & Edate(EvHeadData(16), EvHeadData(17), EvHeadData(18))
                                    Case 6 'Starting Time as a string
                                        Outhead = "Start Time"
                                        Outhead = Outhead + Sep & Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                                    Case 7 'Ending Time as a string
                                        Outhead = "End Time"
                                        Outhead = Outhead + Sep & Etime(EvHeadData(39), EvHeadData(40), EvHeadData(41))
                                    Case 8 'Location
                                        Location = ""
                                        If ((EvHeadData(64) <> &HFF)) Then
                                            For Icount = 64 To 80 - 1
                                                Location = Location & Chr(EvHeadData(Icount))
                                            Next
                                        End If
                                        Outhead = "Location"
                                        Outhead = Outhead + Sep + Location
                                    Case Else
                                End Select
                                svfs.WriteLine(Outhead)
                            Next
                            svfs.WriteLine("") ' get a blank line between file header and waveform data file

                            If ((EvHeadData(192) <> &HFF)) Then
                                ' this is an event with the GPS attachment. Output the position
                                If (EvHeadData(192) And b3) = b3 Then
                                    EventString = "GPS" & Sep
                                    If (eGPS("ns") = "S") Then EventString += "-"
                                    EventString = EventString & llsplit(eGPS("lat"), 2) & Sep
                                    If (eGPS("we") = "W") Then EventString += "-"
                                    EventString = EventString & llsplit(eGPS("long"), 3)
                                    svfs.WriteLine(EventString)
                                End If

                                svfs.WriteLine("") ' get a blank line after GPS info if displayed
                            End If
                            ' This summary list reports channel B only, through the high nibble of
                            ' byte 12.
                            Outhead = EUnits("Date,,Max Event Time,Cont.", EvHeadData(12) And b4567)
                            svfs.WriteLine(Outhead)
                            I = 1
                            MxOLAddr = &H7F800000
                            MxOLAddr = MxOLAddr + 255 + 65280 + 16711680
                            VDVCumAddr = EAddr(EvHeadData, 24)
                            VDVCumAddr2 = EAddr(EvHeadData, 28)
                            Do Until VDVCumAddr2 = MxOLAddr
                                Outhead = ""
                                VDVCumAddr2 -= VDVCumAddr
                                If (VDVCumAddr2 > Eventdata.Count - 32) Then
                                    Exit Do
                                End If
                                If (Eventdata(VDVCumAddr2) <> &H80) Then
                                    Exit Do
                                End If

                                ' Slots from 1 on are overwritten with the same record starts as
                                ' in the VDV list, because both walks start from the link at byte
                                ' 28.
                                VDVCumAddrArr(I) = VDVCumAddr2
                                I = I + 1
                                If (EvHeadData(6) And b5) = b5 Then
                                    Outhead = Edate(Eventdata(VDVCumAddr2 + 21), Eventdata(VDVCumAddr2 + 22), Eventdata(VDVCumAddr2 + 23))
                                    ' Each row is labelled "Hour n", where n is the 1-based
                                    ' position of the record in the list.
                                    Outhead = Outhead + Sep + "Hour " & CStr(I - 1)
                                    Outhead = Outhead + Sep & Etime(Eventdata(VDVCumAddr2 + 20), Eventdata(VDVCumAddr2 + 19), Eventdata(VDVCumAddr2 + 18))
                                    Outhead = Outhead + Sep & evalue(Eventdata(VDVCumAddr2 + 16), Eventdata(VDVCumAddr2 + 17), EvHeadData(12) And b4567)
                                End If
                                svfs.WriteLine(Outhead)
                                VDVCumAddr2 = EAddr(Eventdata, VDVCumAddr2 + 28)
                            Loop
                            svfs.WriteLine("")
                            Outhead = EUnits(",,Cont.", EvHeadData(12) And b4567)
                            svfs.WriteLine(Outhead)
                            svfs.WriteLine(",L,V,T")
                            ThePtr = 256 ' data starts after file header 
                            'output data-------------------------------------------------------------------------------------------------------------
                            SampRate = EvHeadData(13)
                            Scale2 = evalue(0, 1, EvHeadData(12) And b4567)
                            HourTime = Etime(EvHeadData(19), EvHeadData(20), EvHeadData(21))
                            DateHr = Val(Hex(EvHeadData(19)))
                            If Val(Hex(EvHeadData(16))) = Val(Hex(EvHeadData(36))) Then
                                TimeHr = Val(Hex(EvHeadData(39)))
                            Else
                                ' Byte 6 decides whether an end on a later day adds 24 to the end
                                ' hour or sets it to 24.
                                If (EvHeadData(6) And &HFF) <> 0 Then
                                    TimeHr = Val(Hex(EvHeadData(39))) + 24
                                Else
                                    TimeHr = 24
                                End If
                            End If
                            VDVCumAddr = 0
                            VDVCumAddrArr(VDVCumAddr) = &HE0
                            Do
                                If DateHr = Val(Hex(EvHeadData(19))) Then
                                    SeCount = 60 * Val(Hex(EvHeadData(20))) + Val(Hex(EvHeadData(21)))
                                Else
                                    SeCount = 0
                                End If

                                If DateHr = TimeHr Then
                                    SeCount = 60 * Val(Hex(EvHeadData(40))) + Val(Hex(EvHeadData(41))) - SeCount
                                    If SeCount <= 0 Then Exit Do
                                    HalfHrCont = Int(SeCount / EvHeadData(13))
                                Else
                                    SeCount = 3600 - SeCount
                                    HalfHrCont = Int(SeCount / EvHeadData(13))
                                End If

                                DateHr = DateHr + 1
                                ' Channel B's readings come after the hour's 120 half-hour VDV
                                ' rows. 120 rows of 6 bytes is 720; with the 2-byte counter, 120
                                ' rows of 8 bytes is 960.
                                Icount = 32 + VDVCumAddrArr(VDVCumAddr)
                                If (EvHeadData(6) And b3) = b3 Then
                                    Icount += 960
                                Else
                                    Icount += 720
                                End If

                                VDVCumAddr = VDVCumAddr + 1
                                If HalfHrCont <= 0 Then
                                    Exit Do
                                End If
                                If (Eventdata(Icount) = &H80) And (Eventdata(Icount + 1) = &H1) Then
                                    'Program will read this as Unexpected hour block Wrong Iteration
                                    Call DisplayError(HourTime & " Export: Data Processing Error - Immediate Hour Block", 2)
                                    Exit Do
                                End If
                                For J1 = 1 To HalfHrCont
                                    Outhead = HourTime.ToString("HH:mm:ss")
                                    NxtHourTime = DateAdd(DateInterval.Second, SampRate, HourTime)
                                    HourTime = NxtHourTime
                                    ' A record header on the last row of the hour is not fatal:
                                    ' Icount steps back one row, 6 bytes or 8 with the counter,
                                    ' and that row's readings are written again. Anywhere else the
                                    ' export reports it and stops.
                                    If (Eventdata(Icount) = &H80) And (Eventdata(Icount + 1) = &H1) Then
                                        If (J1 = HalfHrCont) Then
                                            Icount = Icount - 6
                                            If ((EvHeadData(6) And b3) = b3) Then
                                                Icount = Icount - 2
                                            End If
                                        Else
                                            Call DisplayError(HourTime & " Export: Data Processing Error - Unexpected Hour Block at record " & HalfHrCont, 2)
                                            Exit Do
                                        End If
                                    End If
                                    For J = 1 To 3
                                        v1 = (32768 + (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))) Mod 65536 - 32768
                                        v1 = v1 * Scale2
                                        Outhead = Outhead + Sep + CStr(v1)
                                        Icount = Icount + 2
                                    Next J

                                    If ((EvHeadData(6) And b3) = b3) Then
                                        If (testmode = 1) Then
                                            v1 = (256 * Eventdata(Icount)) + (Eventdata(Icount + 1))
                                            Outhead = Outhead + Sep + CStr(v1)
                                        End If
                                        Icount = Icount + 2
                                    End If
                                    svfs.WriteLine(Outhead)
                                Next
                            Loop Until DateHr > TimeHr
                        End If
                    End If
                End If
            End If
        End If
        ' This closes whichever file is open: the single export file, or the second file when one
        ' was made.
        svfs.Close()
    End Sub
End Class
