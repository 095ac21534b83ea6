Imports System.IO
Imports System.IO.Ports

''' <summary>
''' Shared state and helpers for talking to the logger: the serial routines fill the public buffers
''' below, and the status, index, event and system log readers decode those buffers into forms.
''' Every exchange reuses the module-wide Inbytes and Incount, so a reply must be used before the
''' next call to comm overwrites it.
''' </summary>
Module Util1 'general purpose routines
    ''' <summary>
    ''' logidentity appends the identity reply to this string without clearing it first.
    ''' </summary>
    Public LoggerID As String 'logger id string
    Public LoggerVerNo As Integer 'logger version number
#Region "Common Varibles and Constants"
    ''' <summary>
    ''' Holds either a serial port name passed to OpenSerialPort or the literal "TCP", which routes
    ''' comm through TCPUtil. comm sets it to "" when an exchange throws, and the readers test for
    ''' "" to stop their loops.
    ''' </summary>
    Public CommPortNumber As String 'COMM port number as a string
    ''' <summary>
    ''' Kept as text and handed to OpenSerialPort as the baud rate on every call to comm.
    ''' </summary>
    Public CommPortBaud As String = "115200" 'Comm port baud rate
    Public Instring As String 'in serial port buffer 
    Public Outstring As String
    ''' <summary>
    ''' Shared receive buffer: each comm variant re-dimensions it before sending and trims it to
    ''' 0..Incount afterwards, so after an exchange its length is Incount + 1 and the last element
    ''' is spare.
    ''' </summary>
    Public Inbytes() As Byte 'incoming bytes from serial port
    ''' <summary>
    ''' Bytes received by the last exchange; reset to 0 before reading, and compared by every caller
    ''' against the reply length it expects.
    ''' </summary>
    Public Incount As Integer 'number of bytes from serial port
    ''' <summary>
    ''' Only consulted when CommPortNumber is "TCP": logindex and logsyslog then request this many 1
    ''' KB blocks at a time, when it is below their usual 4.
    ''' </summary>
    Public TCPMaxBlockSize As Integer = 1
    ''' <summary>
    ''' Filled by logstatus with the reply minus its first two bytes and trailing checksum; logindex
    ''' reads the event numbers from elements 2, 3, 18 and 19 and the channel B flag from element 6.
    ''' </summary>
    Public StatData() As Byte 'incoming status data from logger
    ''' <summary>
    ''' Set by logstatus and logrunning to the number of reply bytes they copied.
    ''' </summary>
    Public StatCount As Integer 'number of status bytes read from logger
    ''' <summary>
    ''' Filled by loggps up to the first 255 byte; element 0 carries flag bits, and eGPS parses
    ''' comma-separated fields from element 1 on.
    ''' </summary>
    Public GPSData() As Byte 'raw block of binary gps data
    ''' <summary>
    ''' loggps appends each reply's characters here without clearing it first.
    ''' </summary>
    Public GPSString As String  'linefeed seperated gps string
    ''' <summary>
    ''' Number of bytes loggps copied into GPSData before the 255 terminator.
    ''' </summary>
    Public GPSCount As Integer
    ''' <summary>
    ''' Filled by logbriefstatus; reset to two elements when that exchange throws.
    ''' </summary>
    Public BriefData() As Byte 'raw block of binary brief status data
    Public BriefCount As Integer 'number of brief status bytes read from logger
    ''' <summary>
    ''' logevent fills this with the first 256 bytes of a downloaded event and hands it to the event
    ''' header form.
    ''' </summary>
    Public EvHeadData() As Byte 'event header data block as read from a txt file
    ''' <summary>
    ''' logevent grows this block by block; the length passed on with it, not its size, marks where
    ''' the data ends, because each copy also carries the reply's trailing byte.
    ''' </summary>
    Public EvData() As Byte 'event data block as read from a txt file
    ''' <summary>
    ''' logsyslog stores each 16-byte system log record in columns 1 to 16 of the row for its record
    ''' number; rows run from 0 to 4096.
    ''' </summary>
    Public eiarray(4096, 64) As Integer 'array of imported event index
    Public eisdata(64) As Integer
#End Region
#Region "status return codes"
    Public configmode As Integer 'config id string
    ''' <summary>
    ''' Set only by Keycheck, which reveals more menus for each higher value, so the levels are
    ''' cumulative.
    ''' </summary>
    Public KeyMode As Integer ' 0=view only,  1=Alrivia cal mode,  2=MPU links,  3=design, menu options
    ''' <summary>
    ''' logindex also shows a record's raw address instead of its size while this is 1.
    ''' </summary>
    Public testmode As Integer 'set to 1 in keycheck to activate test record screen and manual comms
    ''' <summary>
    ''' logrunning sets this to 1 and keeps polling until it reads 0 after an exchange.
    ''' </summary>
    Public FormOpen As Integer 'flag for open forms when closing vibcal
    Public PEvent As Integer 'eventno passed to windows
    Public PChannel As String 'channel passed to windows forms
    ''' <summary>
    ''' Used as the starting folder by FileOpenName and FileSaveName.
    ''' </summary>
    Public VibFilePath As String 'place to store file data
    Public DataVaultPath As String 'place to store downloaded logged data
    Public TCPPort As Integer 'tcp port to be used
    Public TCPipaddress As String 'current ip address
#End Region
#Region "Printer Functions"
    Public PrName As String 'printer name for printing gdi
    Public PrintPDFPrefix As String
#End Region
#Region "Display Functions"
    Public textFontType As String = "Microsoft Sans Serif"
    Public graphFontType As String = "Microsoft Sans Serif"
    Public graphFontSize10 As Integer = 10
    Public graphFontSize12 As Integer = 12
    Public graphFontSize15 As Integer = 15
    Public printFontType As String = "Microsoft Sans Serif"
    Public printFontSize15 As Integer = 15
    Public printFontSize12 As Integer = 12
    Public printFontSize10 As Integer = 10
    Public printFontSize9 As Integer = 9
    Public printFontSize8 As Integer = 8
    Public psx As Integer = 1 'pen strok width x
    Public psy As Integer = 1 'pen stroke width y

#End Region
#Region "Bytes"
    ''' <summary>
    ''' Single-bit masks named by bit position; flag bytes from the logger are tested by And-ing
    ''' with them, and any nonzero result counts as set.
    ''' </summary>
    Public Const b0 As Byte = 1 '0000 0001
    Public Const b1 As Byte = 2 '0000 0010
    Public Const b2 As Byte = 4 '0000 0100
    Public Const b3 As Byte = 8 '0000 1000
    Public Const b4 As Byte = 16 '0001 0000
    Public Const b5 As Byte = 32 '0010 0000
    Public Const b6 As Byte = 64 '0100 0000 old channel b
    Public Const b7 As Byte = 128 '1000 0000

    ''' <summary>
    ''' Multi-bit masks named by the bits they cover: b0123 and b4567 split a flag byte into its low
    ''' and high nibbles, which the event code uses for channel A and channel B fields respectively.
    ''' </summary>
    Public Const b01 As Byte = 3 '0000 0011
    Public Const b0123 As Byte = 15 '0000 1111
    Public Const b04 As Byte = 17 '0001 0001
    Public Const b4567 As Byte = 240 '1111 0000
    Public Const b47 As Byte = 144 '1001 0000
    Public Const b57 As Byte = 160 '1010 0000
    Public Const b567 As Byte = 224 '1110 0000
    Public Const b456 As Byte = 112 '0111 0000
    Public Const b45 As Byte = 48 '0011 0000
    Public Const b457 As Byte = 176 '1011 0000
    Public Const b56 As Byte = 96 '0110 0000
#End Region

#Region "General Display and Data Conversion"
    ''' <summary>
    ''' Puts errtext on the main form's second status label and colours it by level: 0 clears the
    ''' colour, 1 is red, 2 dark orange, and any other value peach.
    ''' </summary>
    Public Sub DisplayError(ByVal errtext, ByVal level)
        Vib9000Parent.ToolStripStatusLabel2.Text = errtext
        Select Case level
            Case 0
                Vib9000Parent.ToolStripStatusLabel2.BackColor = Color.Empty
            Case 1
                Vib9000Parent.ToolStripStatusLabel2.BackColor = Color.Red
            Case 2
                Vib9000Parent.ToolStripStatusLabel2.BackColor = Color.DarkOrange
            Case Else
                Vib9000Parent.ToolStripStatusLabel2.BackColor = Color.PeachPuff
        End Select
    End Sub
    ''' <summary>
    ''' Builds a day/month/year string from three BCD bytes: Hex renders each byte's two nibbles as
    ''' digits and Val reads them back as a decimal number, so &amp;H25, &amp;H07, &amp;H09 give
    ''' "25/7 /2009". The year is padded to two digits after a literal 20 and the month keeps a
    ''' space before its slash; a nibble above 9 becomes a hex letter, where Val stops reading.
    ''' </summary>
    Public Function Edate(ByVal edat, ByVal emonth, ByVal eyear) As Object
        Edate = Val(Hex(edat)) & "/" & Val(Hex(emonth)) & " /20" & Right("00" & Val(Hex(eyear)), 2)
    End Function
    ''' <summary>
    ''' Same BCD decoding for a time of day; only minutes and seconds are padded, so &amp;H09,
    ''' &amp;H05, &amp;H30 give "9:05:30".
    ''' </summary>
    Public Function Etime(ByVal ehour, ByVal emin, ByVal esec) As Object
        Etime = Val(Hex(ehour)) & ":" & Right("00" & Val(Hex(emin)), 2) & ":" & Right("00" & Val(Hex(esec)), 2)
    End Function
    ''' <summary>
    ''' Converts BCD hour, minute and second bytes to seconds since midnight: &amp;H01, &amp;H02,
    ''' &amp;H03 give 3600 + 120 + 3 = 3723.
    ''' </summary>
    Public Function Esecond(ByVal ehour, ByVal emin, ByVal esec) As Object
        Dim h As Integer = 0
        h = 60 * 60 * Val(Hex(ehour)) + 60 * Val(Hex(emin)) + Val(Hex(esec))
        Return h
    End Function
    ''' <summary>
    ''' Joins the reading's high and low bytes into one 16-bit count and scales it by the unit the
    ''' flag bits select. The tests run in order and the first match wins; each unit accepts one bit
    ''' from either nibble, and callers mask the flag to one nibble so the two channels don't mix.
    ''' High 4, low 0 with flag 1 gives 1024 × 0.025 = 25.6. A flag with none of the bits returns
    ''' the raw count unscaled.
    ''' </summary>
    Public Function evalue(ByVal valueh, ByVal valuel, ByVal vadflag) 'calculate and decode value from logger
        Dim evlu As Single
        evlu = valueh * 256 + valuel
        If (vadflag And b0) <> 0 Or (vadflag And b4) <> 0 Then ' mms
            evlu = evlu * 0.025
        ElseIf (vadflag And b1) <> 0 Or (vadflag And b5) <> 0 Then ' g
            evlu = evlu * 0.0025
        ElseIf (vadflag And b2) <> 0 Or (vadflag And b6) <> 0 Then ' mm
            evlu = evlu * 0.00625
        ElseIf (vadflag And b3) <> 0 Or (vadflag And b7) <> 0 Then 'ms
            evlu = evlu * 0.001
        End If
        Return evlu
    End Function
    ''' <summary>
    ''' Adds the fourth power of the 16-bit count to a running sum; the count is made Double before
    ''' raising, so even 65535 to the fourth stays representable. A sum of 0 with high 0 and low 10
    ''' gives 10000.
    ''' </summary>
    Function EVDVPow(ByVal VDV4P, ByVal valueh, ByVal valuel)
        Dim lw As Double
        lw = VDV4P + CDbl(valueh * 256 + valuel) ^ 4
        Return lw
    End Function
    ''' <summary>
    ''' Two square roots give the fourth root of a sum built by EVDVPow, which is then scaled by
    ''' 0.001: a sum of 10000 gives 10, returned as 0.01.
    ''' </summary>
    Public Function EVDVRoot(ByVal VDV4P) 'calculate root4 VDV and convert to m/s
        Dim lw As Double
        lw = Math.Sqrt(VDV4P)
        lw = Math.Sqrt(lw)
        Return lw * 0.001
    End Function
    ''' <summary>
    ''' Appends a unit label to eun using the same bit order as evalue, so the label matches the
    ''' scaling evalue applied for that flag; bits 0/4 add mms with a superscript -1 and bits 3/7
    ''' add ms with a superscript -1.75. A flag with none of the bits returns eun unchanged.
    ''' </summary>
    Public Function EUnits(ByVal eun, ByVal vadflag) 'calculate units string
        If (vadflag And b0) <> 0 Or (vadflag And b4) <> 0 Then ' mms
            eun = eun & " mms" & NumbertoSuperScriptedUnicode(-1)
        ElseIf (vadflag And b1) <> 0 Or (vadflag And b5) <> 0 Then ' g
            eun = eun & " g"
        ElseIf (vadflag And b2) <> 0 Or (vadflag And b6) <> 0 Then 'mm
            eun = eun & " mm"
        ElseIf (vadflag And b3) <> 0 Or (vadflag And b7) <> 0 Then 'vdv
            eun = eun & " ms" & NumbertoSuperScriptedUnicode(-1.75)
        End If
        Return eun
    End Function
    ''' <summary>
    ''' Appends the quantity name in evalue's bit order; unlike EUnits it has no case for bits 3 and
    ''' 7, so those flags return eun unchanged.
    ''' </summary>
    Public Function emeasure(ByVal eun, ByVal vadflag) 'measured units
        If (vadflag And b0) <> 0 Or (vadflag And b4) <> 0 Then ' mms
            eun = eun & "PPV"
        ElseIf (vadflag And b1) <> 0 Or (vadflag And b5) <> 0 Then ' g
            eun = eun & "Acceleration"
        ElseIf (vadflag And b2) <> 0 Or (vadflag And b6) <> 0 Then 'mm
            eun = eun & "Displacement"
        End If
        Return eun
    End Function
    ''' <summary>
    ''' Appends quantity name and unit together, the same text emeasure followed by EUnits gives for
    ''' the three cases emeasure covers; bits 3 and 7 add nothing here.
    ''' </summary>
    Public Function emeasureunit(ByVal eun, ByVal vadflag) 'measured units
        If (vadflag And b0) <> 0 Or (vadflag And b4) <> 0 Then ' mms
            eun = eun & "PPV mms" & NumbertoSuperScriptedUnicode(-1)
        ElseIf (vadflag And b1) <> 0 Or (vadflag And b5) <> 0 Then ' g
            eun = eun & "Acceleration g"
        ElseIf (vadflag And b2) <> 0 Or (vadflag And b6) <> 0 Then 'mm
            eun = eun & "Displacement mm"
        End If
        Return eun
    End Function
    ''' <summary>
    ''' Divides 500 by the 16-bit count, so a count of 50 gives 10; the division is done in Single,
    ''' so a count of 0 yields infinity rather than an exception.
    ''' </summary>
    Public Function efreq(ByVal valueh, ByVal valuel) 'calculate and decode value from logger
        Dim lw As Single
        lw = valueh * 256 + valuel
        Return 500 / lw
    End Function
    ''' <summary>
    ''' Names the event type from the high nibble only, matching whole nibble values rather than
    ''' single bits: &amp;H92 masks to &amp;H90, which is b47 and reads "Trig. A, Trig. B".
    ''' Combinations not listed, such as b7 alone or a zero nibble, return an empty string.
    ''' </summary>
    Public Function Etype(ByVal ety) 'event type
        ety = ety And b4567
        Select Case ety
            Case b4
                Return "Trigger A "
            Case b5
                Return "Continuous A"
            Case b6
                Return "VDV"
            Case b47
                Return "Trig. A, Trig. B"
            Case b57
                Return "Cont. A ,Cont. B"
            Case b567
                Return "VDV A ,Cont. B"
            Case b457
                Return "Trig. A(, Cont. B)"
            Case b4567
                Return "(Cont A), Cont. B"
            Case b45
                Return "Continuous B"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Counts channels from the flag bits: a base of 3, plus 3 for bit 1 and 1 each for bits 2 and
    ''' 3, so &amp;H0E gives 8. Other bits don't change the count.
    ''' </summary>
    Public Function EChanCount(ByVal ety) 'number of channels
        Dim evchans As Object = 3
        If ety And b1 Then
            evchans = evchans + 3
        End If
        If ety And b2 Then
            evchans = evchans + 1
        End If
        If ety And b3 Then
            evchans = evchans + 1
        End If
        Return evchans
    End Function
    ''' <summary>
    ''' Builds the channel description: bit 1's label replaces bit 0's, and the later bits each
    ''' append a suffix, so &amp;H13 gives "CH A+B, VDV". Bits 3 and 7 are ignored, and with neither
    ''' bit 0 nor bit 1 set the result starts with the separator.
    ''' </summary>
    Public Function Echan(ByVal ech) 'channel
        Dim ychan As Object = ""
        If ech And b0 Then ychan = "CH A"
        If ech And b1 Then ychan = "CH A+B"
        If ech And b2 Then ychan = ychan & ", AOP"
        If ech And b4 Then ychan = ychan & ", VDV"
        If ech And b5 Then ychan = ychan & ", MOD"
        If ech And b6 Then ychan = ychan & ", GPS"
        Return ychan
    End Function
    ''' <summary>
    ''' Multiplies the low nibble by a size unit taken from the high nibble: 128 when the high
    ''' nibble is zero, 64 when bit 7 is set, otherwise 32 (bit 6 only repeats that default).
    ''' &amp;H83 gives 3 × 64 = 192, and &amp;H05 gives 5 × 128 = 640.
    ''' </summary>
    Public Function Ememsize(ByVal memsize) 'event size
        Dim eny As Object = 32
        If (memsize And b4567) = 0 Then
            eny = 128
        Else
            If (memsize And b7) = b7 Then
                eny = 64
            Else
                If (memsize And b6) = b6 Then
                    eny = 32
                End If
            End If
        End If
        eny = (memsize And b0123) * eny
        Return eny
    End Function
    ''' <summary>
    ''' Returns "External" for raw readings above 1100; otherwise maps the reading to a voltage that
    ''' falls as the reading rises, formatted to at most two decimals: 700 gives 6.0 − 43 / 211.2 =
    ''' 5.796…, shown as "5.8". The result is text either way, and logrunning relies on the
    ''' "External" string to tell the cases apart.
    ''' </summary>
    Public Function Evolt(ByVal evo) 'power supply voltage
        Dim evollo As Object = ""
        If evo > 1100 Then
            evollo = "External"
        Else
            evo = evo - 657
            evollo = Format(6.0 - evo / 211.2, "##.##")
        End If
        Return evollo
    End Function
    ''' <summary>
    ''' Formats a reading with fewer decimals as it grows: none from 1000, up to two from 100, three
    ''' from 10, four from 1, and below 1 a leading zero with up to four. Trailing zeros are
    ''' dropped, so 123.456 gives "123.46" and 0.5 gives "0.5"; negative values take the last
    ''' branch.
    ''' </summary>
    Public Function Eformat(ByVal efin) 'format
        Dim efout As String
        Dim lw As Single
        lw = efin
        If lw >= 1000 Then
            efout = lw.ToString("######")
        Else
            If lw >= 100 Then
                efout = lw.ToString("###.##")
            Else
                If lw >= 10 Then
                    efout = lw.ToString("##.###")
                Else
                    If lw >= 1 Then
                        efout = lw.ToString("#.####")
                    Else
                        efout = lw.ToString("0.####")
                    End If
                End If
            End If
        End If
        Return efout
    End Function
    ''' <summary>
    ''' Same scheme for frequencies: whole numbers from 100, one decimal from 10 and up to two below
    ''' that, so 12.34 gives "12.3".
    ''' </summary>
    Public Function Eformatfreq(ByVal efin) 'format
        Dim efout As String
        Dim lw As Single
        lw = efin
        If lw >= 100 Then
            efout = lw.ToString("###")
        Else
            If lw >= 10 Then
                efout = lw.ToString("##.#")
            Else
                efout = lw.ToString("0.##")
            End If
        End If
        Return efout
    End Function
    ''' <summary>
    ''' Shows a memory pointer as two hex digits per byte, chip select first and address high byte
    ''' first: pl 5, pm 0, ph &amp;H2A and pcs 1 give "Chip: 01 Addr: 2A 00 05".
    ''' </summary>
    Public Function EMemPnt(ByVal pl, ByVal pm, ByVal ph, ByVal pcs) 'memory pointer
        Dim pnt As Object = "Chip: " & Right("00" & Hex(pcs), 2) & " Addr: "
        pnt = pnt & Right("00" & Hex(ph), 2) & " " & Right("00" & Hex(pm), 2) & " " & Right("00" & Hex(pl), 2)
        Return pnt
    End Function
    ''' <summary>
    ''' Reads four bytes of eadr from index n as a little-endian address, with the fourth byte
    ''' weighted by 8388608 (2^23): bytes &amp;H10, &amp;H02, 0, 0 give 16 + 512 = 528. logindex
    ''' applies it to record bytes 1 to 4 in test mode.
    ''' </summary>
    Public Function EAddr(ByVal eadr, ByVal n) 'Address
        Return eadr(n) + 256 * eadr(n + 1) + 65536 * eadr(n + 2) + 8388608 * eadr(n + 3)
    End Function
    ''' <summary>
    ''' Computes the percentage from the chip select and high byte only, 25 per chip plus 0.390625
    ''' per high-byte step; pl and pm don't affect it. Chip 2 with high byte 128 gives 50 + 50 =
    ''' 100.
    ''' </summary>
    Public Function eMemPercent(ByVal pl, ByVal pm, ByVal ph, ByVal pcs) 'memory pointer percent
        Dim pnt As Object
        pnt = 25 * pcs
        pnt = pnt + ph * 0.390625
        Return pnt
    End Function
    ''' <summary>
    ''' Returns one comma-separated field of GPSData chosen by name; an unrecognised name falls back
    ''' to the first field. The scan starts at element 1, counts commas until it reaches the wanted
    ''' field, then copies characters up to the next comma, a 255 byte or the array's end: with
    ''' "lat" and "123519,4807.038,N" from element 1 it returns "4807.038". GPSData must already be
    ''' filled by loggps, since reading Length of Nothing throws.
    ''' </summary>
    Public Function eGPS(ByVal gparm) 'Request individual GPS parameters
        Dim ig As Integer = 0
        Select Case gparm
            Case "utc"
                ig = 0
            Case "lat"
                ig = 1
            Case "ns"
                ig = 2
            Case "long"
                ig = 3
            Case "we"
                ig = 4
            Case "fix"
                ig = 5
            Case "sats"
                ig = 6
            Case "hdop"
                ig = 7
        End Select
        Dim egpso As Object = ""
        Dim gpsp As Integer = 0
        For egpsi = 1 To GPSData.Length - 1
            If GPSData(egpsi) = 255 Then Exit For 'end of gps data
            If gpsp <> ig Then 'if gpsp = ig then its the one we want
                If Chr(GPSData(egpsi)) = "," Then gpsp += 1
            Else
                If Chr(GPSData(egpsi)) = "," Then Exit For
                egpso = egpso & Chr(GPSData(egpsi))
            End If
        Next
        Return egpso
    End Function
    ''' <summary>
    ''' Inserts Chr(176), a degree sign under the Western code page, after the second character and
    ''' an apostrophe after the ninth: "4807.038" becomes "48°07.038", and the apostrophe only
    ''' appears when the text has at least nine characters.
    ''' </summary>
    Public Function eLAT(ByVal glat) 'write latitude
        Dim Ga1 As Object = ""
        For i = 1 To glat.Length
            Ga1 = Ga1 + Mid(glat, i, 1)
            If i = 2 Then Ga1 = Ga1 & Chr(176)
            If i = 9 Then Ga1 = Ga1 & "'"
        Next
        Return Ga1
    End Function
    ''' <summary>
    ''' Same as eLAT for longitude, with one more degree digit: the marks follow the third and tenth
    ''' characters, so "01131.000" becomes "011°31.000".
    ''' </summary>
    Public Function eLONG(ByVal glong) 'write longitude
        Dim Ga1 As Object = ""
        For i = 1 To glong.Length
            Ga1 = Ga1 + Mid(glong, i, 1)
            If i = 3 Then Ga1 = Ga1 & Chr(176)
            If i = 10 Then Ga1 = Ga1 & "'"
        Next
        Return Ga1
    End Function
    ''' <summary>
    ''' Copies llin and inserts a space after character llsp: ("ABCDEF", 2) gives "AB CDEF"; a
    ''' position of 0 or past the end leaves the text unchanged.
    ''' </summary>
    Public Function llsplit(ByVal llin, ByVal llsp)
        Dim Ga1 As Object = ""
        For i = 1 To llin.Length
            Ga1 = Ga1 + Mid(llin, i, 1)
            If i = llsp Then Ga1 = Ga1 & " "
        Next
        Return Ga1
    End Function
    ''' <summary>
    ''' Spaces a six-digit time after the hours and minutes: "123519" gives "12 35 19".
    ''' </summary>
    Public Function eUTC(ByVal gutc) 'write utc
        Dim Ga1 As Object = ""
        For i = 1 To gutc.Length
            Ga1 = Ga1 + Mid(gutc, i, 1)
            If i = 2 Then Ga1 = Ga1 & " "
            If i = 4 Then Ga1 = Ga1 & " "
        Next
        Return Ga1
    End Function
    ''' <summary>
    ''' Left-pads to two characters or keeps only the last two: "A" gives "0A" and "1FF" gives "FF".
    ''' </summary>
    Public Function hdisp(ByVal dhex) 'display hex as right most char
        Return Right("00" & dhex, 2)
    End Function
#End Region
#Region "Application Directory"
    ''' <summary>
    ''' Returns the base directory of the current application domain, which need not equal the
    ''' working directory that Keycheck's relative key file path depends on.
    ''' </summary>
    Public Function App_Path() As String 'Get application path
        Return AppDomain.CurrentDomain.BaseDirectory
    End Function
#End Region
#Region "String to Hex Conversions"
    ''' <summary>
    ''' Lists the codes of the first vlen characters, or of the whole string when vlen is 0, each
    ''' preceded by a space, shows them in a message box and returns them: "AB" gives " 65 66". A
    ''' vlen beyond the string's length reaches empty characters, where Asc throws.
    ''' </summary>
    Public Function vis(ByVal vstring As String, ByVal vlen As Integer) 'string to ascii
        Dim vout As String = ""
        If vlen = 0 Then vlen = Len(vstring)
        For vopc = 1 To vlen
            vout = vout & " " & Asc(Mid(vstring, vopc, 1))
        Next
        MsgBox(vout)
        Return vout
    End Function
    ''' <summary>
    ''' Lists elements 0 to vlen − 1 of a byte array the same way and also shows them in a message
    ''' box; logevent uses it to display short replies.
    ''' </summary>
    Public Function visbyte(ByVal vbyte, ByVal vlen) 'display bytes as ascii
        Dim vout As String = ""
        For vopc = 0 To vlen - 1
            vout = vout & " " & vbyte(vopc)
        Next
        MsgBox(vout)
        Return vout
    End Function
    ''' <summary>
    ''' Prepares a hex digit string for todec: digits stay, A to F move down seven codes so they
    ''' land just above 9 (A becomes ":", F becomes "?"), and anything else, lower-case letters
    ''' included, becomes "0". "1F" gives "1?". The changes apply to the local copy, as thex is
    ''' passed by value.
    ''' </summary>
    Public Function tohex(ByVal thex) 'convert string to hex
        For thexc = 1 To Len(thex)
            Select Case Mid(thex, thexc, 1)
                Case "0" To "9"
                Case "A" To "F"
                    Mid(thex, thexc, 1) = Chr(Asc(Mid(thex, thexc, 1)) - 7)
                Case Else
                    Mid(thex, thexc, 1) = "0"
            End Select
        Next
        Return thex
    End Function
    ''' <summary>
    ''' Reads a string prepared by tohex: each character from "0" to "?" is worth its code minus 48,
    ''' so 0 to 15, and the total shifts left one hex digit per character. "1?" gives 1 × 16 + 15 =
    ''' 31; any other character counts as 0 but still shifts.
    ''' </summary>
    Public Function todec(ByVal tdec) 'convert hex string from tohex to decimal
        Dim tval As Object = 0
        For thexc = 1 To Len(tdec)
            tval = tval * 16
            Select Case Mid(tdec, thexc, 1)
                Case "0" To "?"
                    tval = tval + Asc(Mid(tdec, thexc, 1)) - 48
                Case Else
                    tval = tval + 0
            End Select
        Next
        Return tval
    End Function
#End Region
#Region "Check Sum"
    ''' <summary>
    ''' Sums the character codes and keeps the low byte: "AB" gives 65 + 66 = 131.
    ''' </summary>
    Public Function csum(ByVal buffer) 'calculate and return a check sum for a string of characters
        Dim CheckSum As Integer = 0  'holds the value of our checksum
        For CurrentChar = 1 To Len(buffer)
            CheckSum = CheckSum + Asc(Mid(buffer, CurrentChar, 1))
        Next
        Return CheckSum Mod 256
    End Function
    ''' <summary>
    ''' Sums elements 0 through bytecount inclusive and keeps the low byte. Command builders leave
    ''' element 0 at zero, put the command from element 1 and pass count − 1, so the sum covers the
    ''' command bytes before the checksum slot: logstatus's 67 and 50 sum to 117, stored in element
    ''' 3.
    ''' </summary>
    Public Function csumbyte(ByVal bytebuffer, ByVal bytecount) 'calculate and return a check sum for a set pf bytes
        Dim CheckSum As Integer = 0  'holds the value of our checksum
        For CurrentChar = 0 To bytecount
            CheckSum = CheckSum + bytebuffer(CurrentChar)
        Next
        Return CheckSum Mod 256
    End Function
    ''' <summary>
    ''' Returns 0 when the last character's code equals the sum of the others modulo 256, otherwise
    ''' the nonzero difference, which can be of either sign; strings shorter than two characters
    ''' return -1. "AB" followed by Chr(131) gives 131 − 131 = 0.
    ''' </summary>
    Public Function csumcheck(ByVal buffer) 'check if string checksumed correctly >=0 if good
        Dim CheckSum As Integer  'holds the value of our checksum
        If Len(buffer) < 2 Then
            Return -1
        End If
        For CurrentChar = 1 To Len(buffer) - 1
            CheckSum = CheckSum + Asc(Mid(buffer, CurrentChar, 1))
        Next
        Return CheckSum Mod 256 - Asc(Mid(buffer, Len(buffer), 1))
    End Function
#End Region
#Region "Send and receive characters to and from serial port"
    ''' <summary>
    ''' Looks up a text encoding by name through the framework, which throws for an unknown name.
    ''' </summary>
    Public Function GetEncoding(ByVal name As String)
        Return System.Text.Encoding.GetEncoding(name)
    End Function
    ''' <summary>
    ''' Collects characters from position posn up to, but not including, the first whose code is
    ''' chara: ("AB,C", 1, 44) gives "AB". If the terminator never comes, Mid returns an empty
    ''' string past the end and Asc of that throws.
    ''' </summary>
    Public Function extractstring(ByVal exst, ByVal posn, ByVal chara) 'extract a substring terminated with chara
        Dim exstr As String = ""
        Do Until Asc(Mid(exst, posn, 1)) = chara
            exstr = exstr & Mid(exst, posn, 1)
            posn = posn + 1
        Loop
        Return exstr
    End Function
    ''' <summary>
    ''' Sends one command and collects the reply into Inbytes and Incount. For "TCP" the exchange
    ''' goes to TCPUtil.TCPComms; otherwise the serial port is opened for this call only and
    ''' disposed afterwards. Reading is one byte at a time with shrinking timeouts, and the loop
    ''' only ends when a read times out. Any other exception is treated as a lost logger: a message
    ''' is shown and the module-wide port name is cleared so the reading loops stop.
    ''' </summary>
    Public Sub comm(ByVal CommPortNumber, ByVal Outbyte, ByVal outcount, ByVal insize) 'send command to comm port and get response
        ' Leaves room for 400 bytes beyond the expected size; a longer reply makes Read throw,
        ' which the outer Catch treats like a disconnection.
        ReDim Inbytes(400 + insize) 'single serial buffer used for input and output
        If CommPortNumber = "TCP" Then
            TCPUtil.TCPComms(Outbyte, outcount, insize)
        Else
            Dim nread As Integer 'return code when reading serial port
            nread = 0
            Incount = 0
            Try
                'open port
                With My.Computer.Ports.OpenSerialPort(CommPortNumber, CommPortBaud)
                    Try
                        'set port parameters
                        .DataBits = 8 '8-bit data
                        ' Framing is 8 data bits, no parity and two stop bits; OpenSerialPort
                        ' already applied the baud rate.
                        .StopBits = IO.Ports.StopBits.Two
                        .Parity = IO.Ports.Parity.None
                        ' Bytes left over from an earlier exchange are dropped so the reply count
                        ' starts clean.
                        .DiscardOutBuffer() 'clear output buffer
                        .DiscardInBuffer() 'Clear the port's buffer
                        'with port open write to comm port
                        .Write(Outbyte, 1, outcount) 'write bytes
                        ' Allows two seconds for the first reply byte.
                        .ReadTimeout = 2000
                        Try
                            Do
                                ' Reads into the next free slot; a timeout here is the normal end
                                ' of a reply.
                                nread = .Read(Inbytes, Incount, 1) 'read byte found
                                If nread > 0 Then
                                    ' Once bytes flow, a one-second gap ends the reply.
                                    .ReadTimeout = 1000 'revert to short timeout
                                    Incount += 1 'count bytes received
                                    ' An insize of 0 means no expected length, so such a reply
                                    ' always ends on the one-second gap.
                                    If insize > 0 Then
                                        If Incount >= insize Then
                                            ' With the expected size reached, only a 10 ms gap is
                                            ' allowed, so trailing bytes are drained quickly
                                            ' instead of waiting a full second.
                                            .ReadTimeout = 10 'revert to short timeout
                                        End If
                                    End If
                                End If
                            Loop
                        Catch ex As TimeoutException
                        End Try
                        ' Trims the buffer so its upper bound is Incount, leaving one spare
                        ' element after the received bytes.
                        ReDim Preserve Inbytes(0 To Incount)
                    Finally
                        If Not .Equals(Nothing) Then
                            .Dispose()
                        End If
                    End Try
                End With
            Catch
                ' Reached for failures other than a read timeout, such as a missing port or an
                ' overfull buffer.
                MsgBox("Logger disconnected", vbInformation)
                Util1.CommPortNumber = "" ' the module's port (not the parameter), so callers see it
                ' Keeps whatever arrived before the failure, trimmed the same way.
                ReDim Preserve Inbytes(0 To Incount)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same exchange as comm on a port the caller has already opened and keeps: nothing is opened,
    ''' configured or disposed here, and exceptions other than a timeout pass to the caller. The
    ''' buffer holds at most 257 bytes.
    ''' </summary>
    Public Sub commstat(ByVal CommPortNumber, ByVal Outbyte, ByVal outcount, ByVal insize, ByVal com1) 'send command to comm port and get response
        ReDim Inbytes(256) 'single serial buffer used for input and output
        Dim nread As Integer 'return code when reading serial port
        nread = 0
        Incount = 0
        With com1
            .DiscardOutBuffer() 'clear output buffer
            .DiscardInBuffer() 'Clear the port's buffer
            .Write(Outbyte, 1, outcount) 'write bytes
            .ReadTimeout = 1000
            Try
                Do
                    ' Lets queued window messages run between single-byte reads, so forms stay
                    ' responsive during a long reply.
                    System.Windows.Forms.Application.DoEvents()
                    nread = .Read(Inbytes, Incount, 1) 'read byte found
                    If nread > 0 Then
                        ' Shorter gaps than comm's: 1000 ms for the first byte and 200 ms between
                        ' bytes.
                        .ReadTimeout = 200 'revert to short timeout
                        Incount += 1 'accumulate number of bytes received
                        ' With insize 0 the first byte already switches to the 10 ms gap.
                        If Incount >= insize Then
                            .ReadTimeout = 10 'revert to short timeout
                        End If
                    End If
                Loop
            Catch ex As TimeoutException
            End Try
            ReDim Preserve Inbytes(0 To Incount)
        End With
    End Sub
    ''' <summary>
    ''' Variant for a caller-owned port with a 21-byte buffer and no expected length; the reply ends
    ''' on a 200 ms gap, except that one starting with bytes 66, 50 ("B2") ends after its third byte
    ''' unless more bytes are already buffered. A reply over 21 bytes makes Read throw to the
    ''' caller.
    ''' </summary>
    Public Sub commboot(ByVal CommPortNumber, ByVal Outbyte, ByVal outcount, ByVal com1) 'send command to comm port and get response
        ReDim Inbytes(20) 'single serial buffer used for input and output
        Dim nread As Integer 'return code when reading serial port
        nread = 0
        Incount = 0
        With com1
            .DiscardOutBuffer() 'clear output buffer
            .DiscardInBuffer() 'Clear the port's buffer
            .Write(Outbyte, 1, outcount) 'write bytes
            .ReadTimeout = 1000
            Try
                Do
                    nread = .Read(Inbytes, Incount, 1) 'read byte found
                    If nread > 0 Then
                        .ReadTimeout = 200 'revert to short timeout
                        Incount += 1 'accumulate number of bytes received
                        If Incount = 3 Then
                            If Inbytes(0) = 66 And Inbytes(1) = 50 Then .ReadTimeout = 0
                        End If
                    End If
                Loop
            Catch ex As TimeoutException
            End Try
            ReDim Preserve Inbytes(0 To Incount)
        End With
    End Sub
    ''' <summary>
    ''' Requests a block of blocksizek bytes through comm, retrying until the reply's checksum
    ''' holds, and leaves the last attempt's reply in Inbytes and Incount. It stops early when comm
    ''' has cleared the module's port; the length is left to callers, which compare Incount with the
    ''' block size plus 8 framing bytes.
    ''' </summary>
    Public Sub commblock(ByVal CommPortNumber, ByVal Outbyte, ByVal outcount, ByVal blocksizek) 'send command to comm port and get response
        ReDim Inbytes(blocksizek + 200)
        'single serial buffer used for input and output
        Dim checksum As Integer 'calculate check sum
        Dim tries As Integer = 0 'attempts made
        checksum = 0
        Do
            tries += 1
            ' Exits on the fourth pass, so comm runs at most three times.
            If tries = 4 Then Exit Do
            checksum = 0
            Incount = 0
            ' comm is told to expect the block plus 8 framing bytes, so it switches to the short
            ' timeout once the whole block is in.
            comm(CommPortNumber, Outbyte, outcount, blocksizek + 8)
            ' comm blanks the module field, not the parameter passed here, when the logger is
            ' lost.
            If Util1.CommPortNumber = "" Then
                Exit Do
            End If
            If Incount > 0 Then
                For chicount = 0 To Incount - 1
                    checksum = checksum + Inbytes(chicount)
                    checksum = checksum Mod 256
                Next
                ' The running sum includes the last byte, so comparing it with twice the last byte
                ' means the earlier bytes must sum to the last byte modulo 256: 10, 20, 30 sum to
                ' 60, which equals 2 × 30. An empty reply fails and is retried.
                If checksum = (2 * Inbytes(Incount - 1)) Mod 256 Then
                    Exit Do
                End If
            End If
        Loop
        ReDim Preserve Inbytes(0 To Incount)
    End Sub
#End Region
#Region "Logger Status"
    ''' <summary>
    ''' Asks the logger for its full status ("C2" plus checksum); with at least 59 bytes and a good
    ''' checksum the reply goes into StatData and the status form can be shown. A short or bad reply
    ''' leaves StatData at the two elements set first, and an exception resets it to two elements,
    ''' with the error shown only when showstatus is 1.
    ''' </summary>
    Public Sub logstatus(ByVal showstatus)
        Dim ustatus(8) As Byte 'send block to format index memory
        Dim ucount As Integer 'query status
        Dim ulen As Integer 'command to comm port and get response
        Try
            ' Any open status form is closed first; it is shown again only after a good reply with
            ' showstatus 1.
            status.Close()
            ReDim StatData(1)
            ucount = 3
            ustatus(1) = 67 ' C
            ustatus(2) = 50 ' 2
            ' Checksum of the two command bytes goes in element 3; comm sends elements 1 to 3.
            ustatus(3) = csumbyte(ustatus, ucount - 1)
            comm(CommPortNumber, ustatus, ucount, 59)
            If Incount >= 59 Then 'see if read an event header
                ' The last byte must equal the sum of every byte before it, counted from element
                ' 0.
                If Inbytes(Incount - 1) = csumbyte(Inbytes, Incount - 2) Then
                    StatCount = 0
                    'store read incoming data as statdata bytes
                    ReDim StatData(Incount - 3)
                    For ulen = 2 To Incount - 2
                        StatData(ulen - 2) = Inbytes(ulen)
                        StatCount += 1
                    Next
                    If showstatus = 1 Then status.Show()
                End If
            End If
        Catch ex As System.Exception
            If showstatus = 1 Then MsgBox(ex.Message & " Unable to read logger status", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Logger Connection")
            ReDim StatData(1)
        End Try
    End Sub
#End Region
#Region "Logger GPS"
    ''' <summary>
    ''' Asks the logger for its GPS record and copies it, up to the first 255 byte, into both
    ''' GPSString and GPSData. The status form's GPS step runs only when showgps is 1, the data is
    ''' present and bit 3 of its first byte is set. On a short reply GPSData and GPSString keep
    ''' their previous contents.
    ''' </summary>
    Public Sub loggps(ByVal showgps)
        Dim usends(8) As Byte 'send block to format index memory
        Dim ucountg As Integer 'query status
        Dim ulen As Integer 'command to comm port and get response
        Try
            ucountg = 5
            usends(1) = 67 ' C
            usends(2) = 67 ' C
            usends(3) = 5 ' index logger
            ' Element 4 stays 0; the checksum covers elements 0 to 4 and goes in element 5, the
            ' last of the five bytes sent.
            usends(5) = csumbyte(usends, ucountg - 1)
            comm(CommPortNumber, usends, ucountg, 67)
            If Incount >= 67 Then 'see if read an event header
                ' Sized like StatData in logstatus: room for the reply minus two leading bytes and
                ' the final byte.
                ReDim GPSData(Incount - 3)
                GPSCount = 0
                ' The first pass builds the text copy, appended to whatever GPSString already
                ' holds.
                For ulen = 2 To Incount - 2
                    If Inbytes(ulen) = 255 Then Exit For
                    GPSString = GPSString & Chr(Inbytes(ulen))
                    GPSCount += 1
                Next
                'store read incoming data as gps bytes
                GPSCount = 0
                For ulen = 2 To Incount - 2
                    If Inbytes(ulen) = 255 Then Exit For
                    GPSData(ulen - 2) = Inbytes(ulen)
                    GPSCount += 1
                Next
                If showgps = 1 Then
                    ' A first byte of 255 means the reply held no GPS data at all.
                    If GPSData(0) <> 255 Then
                        If (GPSData(0) And b3) = b3 Then
                            status.gpsadd()
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            If showgps = 1 Then MsgBox(ex.Message & " Unable to read logger status", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Logger Connection")
        End Try
    End Sub
#End Region
#Region "Logger Brief Status"
    ''' <summary>
    ''' Brief status exchange ("CB" plus checksum): a reply of at least 19 bytes is copied, minus
    ''' its two leading bytes and last byte, into BriefData, and the brief status form is shown when
    ''' showstatus is 1. No checksum is tested here, and a short reply leaves BriefData as it was.
    ''' </summary>
    Public Sub logbriefstatus(ByVal showstatus)
        Dim ustatus(8) As Byte 'send block to format index memory
        Dim ucount As Integer 'query status
        Dim ulen As Integer 'command to comm port and get response
        Try
            StatusBrief.Close()
            ucount = 3
            ustatus(1) = 67 ' C
            ustatus(2) = 66 ' B
            ustatus(3) = csumbyte(ustatus, ucount - 1)
            comm(CommPortNumber, ustatus, ucount, 19)
            If Incount >= 19 Then 'read brief status
                BriefCount = 0
                ReDim BriefData(Incount - 3)
                For ulen = 2 To Incount - 2
                    BriefData(ulen - 2) = Inbytes(ulen)
                    BriefCount += 1
                Next
                If showstatus = 1 Then StatusBrief.Show()
            End If
        Catch ex As System.Exception
            If showstatus = 1 Then MsgBox(ex.Message & " Unable to read logger status", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Logger Connection")
            ReDim BriefData(1)
        End Try
    End Sub
#End Region
#Region "Logger Identity"
    'display logger identity string
    Public Sub logidentity()
        Dim ustatus(8) As Byte 'send block to format index memory
        Dim ucount As Integer 'query status
        Dim ulen As Integer 'command to comm port and get response
        Try
            ' The identity command is the single byte in element 1, with no checksum.
            ucount = 1
            ustatus(1) = 105 ' i
            comm(CommPortNumber, ustatus, ucount, 41)
            ' The 40 identity characters are bytes 0 to 39 of the reply; later bytes are not
            ' added.
            If Incount >= 41 Then 'if id string read
                ulen = 0
                'extract id string
                LoggerID = LoggerID & Chr(Inbytes(ulen))
                ulen += 1
                Do Until ulen > 39
                    LoggerID = LoggerID & Chr(Inbytes(ulen))
                    ulen += 1
                Loop
                ' The label shows the first 16 characters, then Len − 17 characters from position
                ' 17, so an identity of exactly 40 characters shows characters 17 to 39 as the
                ' serial part.
                Vib9000Parent.ToolStripStatusLabel1.Text = "Connected: USB (" & CommPortNumber & ") " & _
                                                    Mid(LoggerID, 1, 16) & " S/N " & Mid(LoggerID, 17, Len(LoggerID) - 17)

            End If
        Catch ex As System.Exception
            MsgBox(ex.Message & " Unable to communicate with logger", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Logger Connection")
        End Try
    End Sub
#End Region
#Region "Logger Index"
    ''' <summary>
    ''' Reads the logger's event index and lists each valid event in the index form's grid. Fresh
    ''' status comes first, because the event numbers and the channel B flag are taken from
    ''' StatData. The index is fetched in requests of oblocks kilobytes, 16 records of 64 bytes per
    ''' kilobyte, starting with the request that holds the first event and following the memory
    ''' round when the index wraps. A record is listed only if its checksum holds and it has data;
    ''' four failed requests in a row end the read.
    ''' </summary>
    Public Sub logindex()
        Dim oki As Integer 'chip select byte of index address
        Dim ook As Integer 'index memory pointer high
        Dim occ As Integer 'index memory pointer low
        Dim okm As Integer 'index memory pointer medium
        Dim oeblock As Integer 'failed block reads in a row
        Dim occs As Integer 'number of blocks read
        Dim ohcount As Integer 'increment counter for header
        Dim oblocks As Integer 'blocks of data read from logger per request
        Dim ochbcols As Integer 'column offset when channel B is fitted
        Dim oim As Integer 'index event number
        Dim ojc As Integer 'starting address for index
        Dim ojd As Integer 'start data pointer
        Dim oilimit As Integer 'index limit on data vs blocks
        Dim oievent As Integer 'requests before the index address wraps
        Dim opdata As Integer 'flag for event with data
        Dim olevent As Integer 'index event row in grid
        Dim maxsize As Integer
        Dim upsize As Integer 'events read per request
        Dim oistart As Integer 'starting location of formatted data available
        Dim oltotal As Integer 'event before first data event
        Dim ousend() As Byte 'send block to format index memory
        Dim oucount As Integer 'query status
        Dim oulen As Integer 'position in the received block
        Dim odisp As Decimal
        Dim otext As String
        Dim orecord() As Byte
        Vib9000Parent.ToolStripProgressBar1.Maximum = 10
        Vib9000Parent.ToolStripProgressBar1.Value = 1
        Vib9000Parent.ToolStripStatusLabel2.Text = "Logger Index - Port:" & CommPortNumber
        Application.DoEvents()
        Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Try
            index.Close()
            ' logstatus(0) refreshes StatData without showing the status form; if that failed,
            ' StatData has only two elements and the reads below throw into this routine's Catch.
            logstatus(0)
            index.DataGridView1.Rows.Clear()
            index.DataGridView1.ColumnCount = 10
            ochbcols = 0
            ' With channel B fitted, four more columns hold its values and the size column moves
            ' right by four.
            If (StatData(6) And b1) Then
                ochbcols = 4
                index.DataGridView1.ColumnCount = 14
                index.DataGridView1.Width = index.DataGridView1.Width + 250
            End If
            maxsize = 128 'must be 256 or less
            ' Four 1 KB blocks per request, or fewer over TCP when TCPMaxBlockSize is smaller.
            oblocks = 4
            If CommPortNumber = "TCP" Then
                If TCPMaxBlockSize < 4 Then oblocks = TCPMaxBlockSize
            End If
            ' Records per request: 16 records of 64 bytes in each 1 KB block, so 64 for four
            ' blocks.
            upsize = oblocks * 16
            ' Requests that cover maxsize blocks before the address starts again at 0; 32 for four
            ' blocks.
            oievent = maxsize / oblocks
            ohcount = 0
            oim = 0
            oki = 0
            ook = 0
            okm = 0
            occ = 0
            oistart = 0
            oltotal = 0
            'added Dec17,2014 multiple pointer starts bug. Pointer start was not 64 byte boundary
            'in this case pointer is joined with previous any overlapping events are discarded in sort
            'which kept neaest point to end of memory
            ojc = StatData(2) + 256 * StatData(3)
            ojd = StatData(18) + 256 * StatData(19)
            If ojc = 0 Then
                MsgBox("No Events in Logger", MsgBoxStyle.Exclamation, "Event Index")
                Exit Sub
            End If
            ' A lower number above the upper one means the index has wrapped, so the upper one is
            ' moved past the end to keep the span positive: ojd 9900 and ojc 50 give a span of
            ' 10049 − 9900 = 149.
            If ojd > ojc Then ojc += 9999 '10000 events
            'calculate number of loops
            oilimit = 1 + Int((ojc - ojd) / upsize)
            If ojc > 9999 Then oilimit += 1
            If ojd Mod 64 <> 0 Then oilimit += 1
            'calculate starting blocks
            ohcount = Int(ojd / upsize)
            oim = ohcount * upsize
            occ = 0
            okm = Int(oim Mod 2048 / 4) Mod 256
            ook = Int(oim Mod 2048 / 1024) Mod 256
            oki = 0
            Vib9000Parent.ToolStripProgressBar1.Maximum = oilimit
            ' Working copy of every record read, indexed by record number with its bytes in
            ' columns 1 to 64; the rows cover record numbers up to 9999 with room to spare.
            Dim ontoevent(10200, 64) As Integer
            olevent = 0
            occs = 0
            oeblock = 0
            opdata = 1
            'read in blocks of data
            Do
                'issue otalk read format command
                ReDim ousend(8) 'send block to format index memory
                ' Read command: F, 4, the four address bytes from chip select down to low, the
                ' block count, then the checksum of elements 0 to 7 in element 8.
                oucount = 8
                ousend(1) = 70 ' F
                ousend(2) = 52 ' 4 Alrivia Talk protcol, starting at index address 0
                ousend(3) = oki
                ousend(4) = ook
                ousend(5) = okm
                ousend(6) = occ
                ousend(7) = oblocks
                ousend(8) = csumbyte(ousend, oucount - 1)
                ' commblock retries a bad checksum itself; the checks below handle a lost port and
                ' a wrong length.
                commblock(CommPortNumber, ousend, oucount, oblocks * 1024)
                If CommPortNumber = "" Then
                    Exit Do
                ElseIf Incount <> 8 + oblocks * 1024 Then
                    If Incount <> 0 Then MsgBox("Data length incorrect: " & Incount)
                    ' Counts failed requests in a row; a good one resets it, and the fourth
                    ' failure ends the read. The same address is requested again next time.
                    oeblock = oeblock + 1
                    If oeblock = 4 Then Exit Do
                Else
                    ' Index records begin at the eighth byte of the reply.
                    oulen = 7 'skip first 7 bytes of data
                    ' One pass per 64-byte record in the reply: 64 passes for four blocks.
                    For oblock = 1 To 1024 * oblocks / 64
                        opdata = 0
                        ' Record number 0 is never listed; its bytes are skipped.
                        If oim = 0 Then
                            oulen = oulen + 64
                        Else
                            For olen = 1 To 64
                                ontoevent(oim, olen) = Inbytes(oulen)
                                oulen = oulen + 1
                            Next
                            'check for valid event
                            Dim oaccrue As Byte = 0
                            ' A record is valid when the low byte of the sum of bytes 1 to 5
                            ' equals byte 6.
                            For obucket = 1 To 5 'accrue check sum for 1-5
                                oaccrue = (oaccrue + ontoevent(oim, obucket)) Mod 256
                            Next
                            If oaccrue <> ontoevent(oim, 6) Then
                                opdata = 0
                            Else
                                ' Bytes 9 and 10 both 255, the only case where their bitwise And
                                ' is 255, mark an unused record.
                                If (ontoevent(oim, 9) And ontoevent(oim, 10)) = 255 Then
                                    opdata = 0
                                Else
                                    If ontoevent(oim, 7) = 0 Then
                                        opdata = 0  'zero event size
                                    Else
                                        opdata = 1 'if loaded event has data
                                    End If
                                End If
                            End If
                        End If
                        If opdata = 1 Then
                            ' orecord is the byte copy used for decoding below; index.Iarray keeps
                            ' the same values for the index form.
                            ReDim orecord(64)
                            For oreci = 1 To 64 'fill array value passed to display form
                                orecord(oreci) = CByte(ontoevent(oim, oreci))
                                index.Iarray(oim, oreci) = ontoevent(oim, oreci)
                            Next
                            index.Visible = True
                            index.DataGridView1.Rows.Add(1)
                            ' Grid rows are numbered by olevent, which counts listed events only,
                            ' while column 0 shows the record number.
                            index.DataGridView1.Rows(olevent).Cells(0).Value = oim 'event no
                            index.DataGridView1.Rows(olevent).Cells(1).Value = Edate(orecord(11), orecord(12), orecord(13))
                            index.DataGridView1.Rows(olevent).Cells(2).Value = Etime(orecord(14), orecord(15), orecord(16))
                            index.DataGridView1.Rows(olevent).Cells(3).Value = Etype(orecord(5))
                            ' An event type nibble of exactly b45 (channel B only) puts channel
                            ' B's unit and three readings, bytes 25 to 30 with the high nibble of
                            ' byte 17 as the unit flag, in columns 8 to 11.
                            If (orecord(5) And b4567) = b45 Then
                                otext = emeasure("", orecord(17) And b4567)
                                otext = EUnits(otext, orecord(17) And b4567)
                                index.DataGridView1.Rows(olevent).Cells(8).Value = otext
                                odisp = Eformat(evalue(orecord(26), orecord(25), orecord(17) And b4567))
                                index.DataGridView1.Rows(olevent).Cells(9).Value = odisp
                                odisp = Eformat(evalue(orecord(28), orecord(27), orecord(17) And b4567))
                                index.DataGridView1.Rows(olevent).Cells(10).Value = odisp
                                odisp = Eformat(evalue(orecord(30), orecord(29), orecord(17) And b4567))
                                index.DataGridView1.Rows(olevent).Cells(11).Value = odisp
                            Else
                                ' Otherwise channel A's unit and readings, bytes 19 to 24 with the
                                ' low nibble of byte 17 as the unit flag, go in columns 4 to 7.
                                otext = emeasure("", orecord(17) And b0123)
                                otext = EUnits(otext, orecord(17) And b0123)
                                index.DataGridView1.Rows(olevent).Cells(4).Value = otext
                                ' evalue takes the high byte first, so each pair is stored low
                                ' byte at the lower index: bytes 19 and 20 form the first reading.
                                odisp = Eformat(evalue(orecord(20), orecord(19), orecord(17) And b0123))
                                index.DataGridView1.Rows(olevent).Cells(5).Value = odisp
                                odisp = Eformat(evalue(orecord(22), orecord(21), orecord(17) And b0123))
                                index.DataGridView1.Rows(olevent).Cells(6).Value = odisp
                                odisp = Eformat(evalue(orecord(24), orecord(23), orecord(17) And b0123))
                                index.DataGridView1.Rows(olevent).Cells(7).Value = odisp
                                ' Channel B readings are added too when the logger has channel B,
                                ' the record's bit 7 is set and the type isn't the b457
                                ' combination.
                                If (StatData(6) And b1) Then
                                    If orecord(5) And b7 Then
                                        If (orecord(5) And b4567) <> b457 Then
                                            otext = emeasure("", orecord(17) And b4567)
                                            otext = EUnits(otext, orecord(17) And b4567)
                                            index.DataGridView1.Rows(olevent).Cells(8).Value = otext
                                            odisp = Eformat(evalue(orecord(26), orecord(25), orecord(17) And b4567))
                                            index.DataGridView1.Rows(olevent).Cells(9).Value = odisp
                                            odisp = Eformat(evalue(orecord(28), orecord(27), orecord(17) And b4567))
                                            index.DataGridView1.Rows(olevent).Cells(10).Value = odisp
                                            odisp = Eformat(evalue(orecord(30), orecord(29), orecord(17) And b4567))
                                            index.DataGridView1.Rows(olevent).Cells(11).Value = odisp
                                        End If
                                    End If
                                End If
                            End If

                            ' A byte 8 of 0 means the count in bytes 9 and 10 is shown divided by
                            ' 4 with a kb suffix: byte 9 of 0 and byte 10 of 1 give 256 / 4 =
                            ' "64kb"; any other byte 8 shows "--".
                            If orecord(8) = 0 Then
                                index.DataGridView1.Rows(olevent).Cells(8 + ochbcols).Value = ((orecord(9) + 256 * orecord(10)) / 4) & "kb"
                            Else
                                index.DataGridView1.Rows(olevent).Cells(8 + ochbcols).Value = "--"
                            End If
                            ' Test mode replaces the size with the record's address from bytes 1
                            ' to 4.
                            If testmode = 1 Then index.DataGridView1.Rows(olevent).Cells(8 + ochbcols).Value = EAddr(orecord, 1)
                            ' oistart tracks the last listed record whose byte 49 isn't 255; the
                            ' counts in Label2 are measured from it.
                            If orecord(49) <> 255 Then
                                otext = ""
                                For opsi = 49 To 64
                                    otext &= Chr(orecord(opsi))
                                Next
                                oistart = oim
                            End If
                            index.Visible = True
                            olevent += 1
                        End If
                        ' oim advances for every 64-byte slot, listed or not, so it stays equal to
                        ' the record number of the next slot.
                        oim += 1
                    Next
                    'update records count
                    oltotal = ojd - 1
                    If oistart > ojc Then
                        index.Label2.Text = oistart - oltotal & " of " & ojc + 1 - oltotal & " events"
                    Else
                        index.Label2.Text = oistart - oltotal & " of " & ojc - oltotal & " events"
                    End If
                    index.Label2.Update()
                    index.DataGridView1.Update()

                    ' A complete request resets the failure count and moves the progress bar; the
                    ' read ends after oilimit good requests.
                    oeblock = 0
                    occs += 1
                    Vib9000Parent.ToolStripProgressBar1.Value = occs
                    If occs >= oilimit Then Exit Do
                    ohcount += 1
                    ' After oievent requests the address wraps to 0 along with the request count;
                    ' otherwise the medium byte steps four per kilobyte and carries into the high
                    ' byte, so with four blocks it goes 0, 16, …, 240, then 0 with the high byte
                    ' one up.
                    If ohcount Mod oievent = 0 Then
                        oki = 0
                        ook = 0
                        okm = 0
                        occ = 0
                        ohcount = 0
                    Else
                        okm = okm + 4 * oblocks
                        If okm >= 256 Then
                            okm = okm Mod 256
                            ook += 1
                        End If
                    End If
                    ' Record numbers stop at 9999; past that the read continues from record 0 at
                    ' address 0, matching the wrap allowed for in ojc.
                    If oim > 9999 Then
                        oim = 0
                        oki = 0
                        ook = 0
                        okm = 0
                        occ = 0
                        ohcount = 0
                    End If
                End If
            Loop
            ' After the loop the label reports oistart's count as both the shown and the total
            ' figure.
            index.Label2.Text = oistart - oltotal & " of " & oistart - oltotal & " events"
            index.Label2.Update()
            index.IfileSource = 0
            index.Focus()
            index.DataGridView1.Focus()
        Catch ex As System.Exception
            MsgBox(ex.Message & " Unable to communicate with logger", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Logger Connection")
            index.Close()
        End Try
    End Sub
#End Region

#Region "Logger Event Data and File Save"
    ''' <summary>
    ''' Downloads an event of blocks kilobytes from the given address in requests of at most
    ''' maxblocksize kilobytes, appending the data to EvData while a new event header form shows
    ''' progress. The first 256 bytes go to the header form as soon as they arrive, and the whole
    ''' data with its length once the loop ends. Four failed requests in a row or a lost port end
    ''' the download; only a lost port skips the final load, so after four failures the partial data
    ''' is still loaded.
    ''' </summary>
    Public Sub logevent(ByVal addrcs, ByVal addrho, ByVal addrmo, ByVal addrlo, ByVal blocks, ByVal maxblocksize) 'ref event number for comm status report and pc datafiles
        Dim oeblock As Integer 'failed block reads in a row
        Dim oblocki As Integer 'blocks read so far
        Dim osblock As Integer 'blocks in this request
        ' EvHeadData gets 257 elements here; the first block replaces it again before filling it.
        EvHeadData = New Byte(256) {}
        Dim eventhead As New eventheader
        eventhead.Show()
        Application.DoEvents()
        Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Vib9000Parent.ToolStripProgressBar1.Maximum = 10 * blocks
        Vib9000Parent.ToolStripProgressBar1.Value = 0
        Vib9000Parent.ToolStripStatusLabel2.Text = "Event "
        Dim cldcount As Integer
        Dim controlpar(8) As Byte
        Dim cldlen As Integer
        Dim ilen As Integer = 0 'length of data received
        oblocki = 0
        oeblock = 0
        cldcount = 0
        osblock = 0
        Do
            If oblocki >= blocks Then Exit Do
            ' Blocks per request are capped at maxblocksize: 10 blocks with a limit of 4 are
            ' fetched as 4, 4, 2.
            If (blocks - oblocki >= maxblocksize) Then
                osblock = maxblocksize
            Else
                osblock = blocks - oblocki
            End If
            eventhead.Label2.Text = CStr(oblocki) & "k of " & blocks & "k"

            cldcount = cldcount + 1
            cldlen = 8
            controlpar(1) = 70 ' F
            controlpar(2) = 52 ' 4 Alrivia Talk protcol
            ' Address bytes go out chip select first and low byte last, as in logindex; only the
            ' medium and high bytes are advanced below.
            controlpar(3) = addrcs
            controlpar(4) = addrho
            controlpar(5) = addrmo
            controlpar(6) = addrlo
            controlpar(7) = osblock
            controlpar(8) = csumbyte(controlpar, cldlen - 1)
            Application.DoEvents()
            commblock(CommPortNumber, controlpar, cldlen, osblock * 1024)
            If CommPortNumber = "" Then Exit Do
            ' A good reply holds 7 leading bytes, osblock × 1024 data bytes and one trailing byte.
            If Incount = 8 + osblock * 1024 Then
                ' The copy takes bytes 7 to Incount − 1, one more than the data, so the reply's
                ' last byte lands just past the data; ilen advances by the data length only, so
                ' the next block overwrites that byte. With osblock 2, Incount is 2056, 2049 bytes
                ' are copied and ilen grows by 2048.
                ReDim Preserve EvData(ilen + Incount - 8)
                For t = 0 To Incount - 8
                    EvData(ilen + t) = Inbytes(t + 7)
                Next
                ilen = ilen + Incount - 8
                Vib9000Parent.ToolStripProgressBar1.Value = 10 * (oblocki + 1)
                ' On the first block its first 256 bytes become the event header, and the header
                ' form is loaded before the rest arrive.
                If oblocki = 0 Then
                    ReDim EvHeadData(256)

                    For a = 0 To 255
                        EvHeadData(a) = EvData(a)
                    Next
                    eventhead.evheadload(EvHeadData)
                End If
                oblocki = oblocki + osblock
                ' Stops as soon as the requested total is in, before the address is advanced.
                If oblocki = blocks Then Exit Do
                'see if all event has been received
                oeblock = 0 ' reset error block flag
                ' Four address steps per kilobyte, with a carry from the medium byte into the high
                ' byte: medium 248 plus 8 for two blocks gives 0 with the high byte one up.
                addrmo = addrmo + 4 * osblock
                If addrmo >= 256 Then
                    addrmo = addrmo Mod 256
                    addrho = addrho + 1
                End If
            Else
                ' An empty reply shows nothing; a long or mid-length one gets a length message,
                ' and one under 20 bytes is listed byte by byte, which visbyte also shows in its
                ' own message box.
                If Incount <> 0 Then
                    If Incount > 8 + osblock * 1024 Then
                        MsgBox("Block length incorrect: " & Incount)
                    ElseIf Incount < 20 Then
                        MsgBox("Message " & Incount & " " & visbyte(Inbytes, Incount))
                    Else
                        MsgBox("Data length incorrect: " & Incount)
                    End If
                End If
                oeblock = oeblock + 1 'increment error block flag
                If oeblock = 4 Then Exit Do
            End If
        Loop
        ' The bar is set to its maximum even when the loop ended early.
        Vib9000Parent.ToolStripProgressBar1.Value = Vib9000Parent.ToolStripProgressBar1.Maximum
        If CommPortNumber <> "" Then eventhead.evload(EvData, ilen)

    End Sub
#End Region
#Region "Logger SysLog Read"
    ''' <summary>
    ''' Reads system log records, 16 bytes each and 4096 in all across the pages from high byte 2,
    ''' into the SysLog form, optionally listing only alarm records. slno is one more than the last
    ''' record number and slstno the first wanted; when slstno is above 0 the range wraps round the
    ''' end of the log, so 4096 is added to slno. Requests run from the one holding slstno to the
    ''' one holding the last record, with address and record number going back to 0 after a full
    ''' pass.
    ''' </summary>
    Public Sub logsyslog(ByVal slno, ByVal slstno, ByVal slalm)
        Dim oki As Integer 'chip select byte of system log address
        Dim ook As Integer 'system log memory pointer high
        Dim occ As Integer 'system log memory pointer low
        Dim okm As Integer 'system log memory pointer medium
        Dim oeblock As Integer 'failed block reads in a row
        Dim occs As Integer 'number of blocks read
        Dim ohcount As Integer 'increment counter for requests
        Dim oblocks As Integer 'blocks of data read from logger per request
        Dim oim As Integer 'system log record number
        Dim olevent As Integer 'row in the grid
        Dim upsize As Integer 'records read per request
        Dim oilimit As Integer 'limit on number of requests
        Dim oievent As Integer 'requests before the system log wraps
        Dim opdata As Integer 'flag for a used record
        Dim oframcountmax As Integer
        Dim orecords As Integer 'system log records found
        Dim ousend() As Byte 'send block to format index memory
        Dim oucount As Integer 'query status
        Dim oulen As Integer 'position in the received block
        Dim slcode As Byte
        Dim sls As String
        Dim sbytes() As Byte
        Dim sshow As Short
        Dim sdchar As String
        Dim sdisplay As String
        Vib9000Parent.ToolStripProgressBar1.Maximum = 10
        Vib9000Parent.ToolStripProgressBar1.Value = 1
        Vib9000Parent.ToolStripStatusLabel2.Text = "Logger System Log - Port:" & CommPortNumber
        Application.DoEvents()
        Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' SysLog is the default form instance; the local name only shortens the With block.
        Dim ueiFormHold As SysLog = SysLog
        With ueiFormHold
            Try
                .DataGridView1.Rows.Clear()
                .DataGridView1.ColumnCount = 6
                ' The log spans 64 kilobytes; with four-block requests that is oievent = 16
                ' requests of upsize = 256 records.
                oframcountmax = 64
                oblocks = 4
                If CommPortNumber = "TCP" Then
                    If TCPMaxBlockSize < 4 Then oblocks = TCPMaxBlockSize
                End If
                upsize = oblocks * 64
                oievent = oframcountmax / oblocks
                ohcount = 0
                oim = 0
                oki = 0
                ook = 2
                okm = 0
                occ = 0
                orecords = 0
                ' Example: slstno 300 and slno 200 become 4296, so oilimit is Int(4294 / 256) −
                ' Int(300 / 256) = 16 − 1 = 15, giving 16 requests from request 1 round past the
                ' wrap to the one holding record 4294.
                If slstno > 0 Then slno += 4096
                ' oilimit + 1 requests: from the one holding record slstno to the one holding the
                ' last record, slno - 2 (slno is the count + 1).
                oilimit = Int((slno - 2) / upsize) - Int(slstno / upsize)
                'calculate starting blocks
                ohcount = Int(slstno / upsize)
                ' oim is the first record of the starting request: slstno 300 gives request 1,
                ' record 256 and medium byte 16.
                oim = ohcount * upsize
                occ = 0
                okm = Int(oim / 16) Mod 256 ' 16-byte records: 16 to each 256-byte step of okm
                ook = 2
                oki = 0
                Vib9000Parent.ToolStripProgressBar1.Maximum = oilimit + 1
                olevent = 0
                occs = 0
                oeblock = 0
                opdata = 1
                'read in blocks of data
                Do
                    'issue otalk read format command
                    ReDim ousend(8) 'send block to format index memory
                    oucount = 8
                    ousend(1) = 70 ' F
                    ousend(2) = 52 ' 4 Alrivia Talk protcol
                    ousend(3) = oki
                    ousend(4) = ook
                    ousend(5) = okm
                    ousend(6) = occ
                    ousend(7) = oblocks
                    ousend(8) = csumbyte(ousend, oucount - 1)
                    commblock(CommPortNumber, ousend, oucount, oblocks * 1024)
                    ' A lost port shows up here as an empty reply; four failed requests in a row
                    ' end the read.
                    If Incount <> 8 + oblocks * 1024 Then
                        If Incount <> 0 Then MsgBox("Data length incorrect: " & Incount)
                        oeblock = oeblock + 1
                        If oeblock = 4 Then Exit Do
                    Else
                        ' Records begin at the eighth byte of the reply; each 1 KB block holds 64
                        ' of them.
                        oulen = 7 'skip first 7 bytes of data
                        For oblock = 1 To 1024 * oblocks / 16
                            'get next system log record
                            opdata = 0
                            For ointoevent = 1 To 16
                                eiarray(oim, ointoevent) = Inbytes(oulen)
                                oulen = oulen + 1
                            Next
                            ' A first byte of 255 marks an unused record; it is stored in eiarray
                            ' but not counted or listed.
                            If eiarray(oim, 1) <> 255 Then opdata = 1
                            If opdata = 1 Then
                                orecords += 1
                                ReDim sbytes(16)
                                For oamem = 1 To 16
                                    sbytes(oamem) = eiarray(oim, oamem)
                                    .SLarray(oim, oamem) = eiarray(oim, oamem)
                                Next
                                ' The first byte is the record code, and its high bits choose the
                                ' kind, tested in order so the first match wins: bit 4 gives W
                                ' whatever else is set, bits 5 and 6 together E, bit 5 alone A,
                                ' bit 6 alone S, bit 7 I. So 17 is W, 33 A, 65 S, 97 E and 128 I;
                                ' a code with none of these bits gets no letter or detail.
                                slcode = sbytes(1)
                                sls = ""
                                If (slcode And b4) = b4 Then
                                    sls = "W" 'write int or start/stop
                                ElseIf (slcode And b56) = b56 Then
                                    sls = "E" 'emails
                                ElseIf (slcode And b5) = b5 Then
                                    sls = "A"  'alarms
                                ElseIf (slcode And b6) = b6 Then
                                    sls = "S"  'sms events only
                                ElseIf (slcode And b7) = b7 Then
                                    sls = "I" 'Start
                                End If
                                'select only alarm events
                                sshow = 1
                                ' With slalm 1 only alarm records get a row, though every used
                                ' record is still counted and stored in SLarray.
                                If slalm = 1 Then
                                    If sls <> "A" Then sshow = 0
                                End If
                                If sshow = 1 Then
                                    .Visible = True
                                    .DataGridView1.Rows.Add(1)
                                    ' Column 0 shows the record number from 1; column 3 the kind
                                    ' letter and the code as three digits, such as "A033".
                                    .DataGridView1.Rows(olevent).Cells(0).Value = oim + 1
                                    .DataGridView1.Rows(olevent).Cells(3).Value = sls & slcode.ToString("D3")
                                    sdchar = ""
                                    sdisplay = ""
                                    If sls = "W" Then 'Write Interrogate T, B, O, H
                                        .DataGridView1.Rows(olevent).Cells(1).Value = Edate(sbytes(3), sbytes(4), sbytes(5))
                                        .DataGridView1.Rows(olevent).Cells(2).Value = Etime(sbytes(6), sbytes(7), sbytes(8))
                                        ' Any nonzero byte 9 reads as logging.
                                        If sbytes(9) And &HFF Then
                                            sdisplay = "Logging "
                                        Else
                                            sdisplay = "Standby "
                                        End If
                                        ' The event count is bytes 11 and 12, low byte first, and
                                        ' the battery reading bytes 13 and 14 through Evolt.
                                        sdisplay = sdisplay & " Memory: " & sbytes(10) & "%"
                                        sdisplay = sdisplay & " Events: " & sbytes(11) + 256 * sbytes(12)
                                        sdisplay = sdisplay & " Battery: " & Evolt(sbytes(13) + 256 * sbytes(14)) & "V"
                                        Select Case slcode
                                            Case 17
                                                sdchar = " Memory erased"
                                            Case 18
                                                sdchar = " System log cleared"
                                            Case 19
                                                sdchar = " Switch on"
                                            Case 20
                                                sdchar = " Modem OFF"
                                            Case 21
                                                sdchar = " Logging start"
                                            Case 22
                                                sdchar = " Logging end"
                                                ' For logging end, byte 2 gives the reason.
                                                Select Case sbytes(2)
                                                    Case 1
                                                        sdchar = sdchar & " - Keypad"
                                                    Case 2
                                                        sdchar = sdchar & " - Remote off"
                                                    Case 3
                                                        sdchar = sdchar & " - Battery Low"
                                                    Case 4
                                                        sdchar = sdchar & " - Timed off"
                                                    Case 5
                                                        sdchar = sdchar & " - Day end"
                                                End Select
                                            Case 23
                                                sdchar = " Modem Power Cycle"
                                            Case 24
                                                sdchar = " Modem Power Cycle (timeout)"
                                            Case 25
                                                sdchar = " Custom"
                                                ' Byte 15 holds the custom flags: bit 2 adds alarms,
                                                ' as SMS alarms when bit 3 is also set, and bit 4
                                                ' adds SMS status.
                                                If sbytes(15) And b2 Then
                                                    If sbytes(15) And b3 Then
                                                        sdchar = sdchar & " SMS Alarms"
                                                    Else
                                                        sdchar = sdchar & " Alarms"
                                                    End If
                                                End If
                                                If sbytes(15) And b4 Then
                                                    sdchar = sdchar & " SMS Status"
                                                End If
                                        End Select
                                    ElseIf sls = "A" Then
                                        .DataGridView1.Rows(olevent).Cells(1).Value = Edate(sbytes(3), sbytes(4), sbytes(5))
                                        .DataGridView1.Rows(olevent).Cells(2).Value = Etime(sbytes(6), sbytes(7), sbytes(8))
                                        ' Byte 13 holds both unit flags, low nibble for channel A
                                        ' and high nibble for channel B; channel A's reading from
                                        ' bytes 9 and 10 is left out when bit 3 is set, while
                                        ' channel B's from bytes 11 and 12 is always shown.
                                        If (sbytes(13) And b3) = 0 Then
                                            sdisplay = "CHA "
                                            ' The Single from evalue is appended as it stands,
                                            ' without the rounding Eformat gives the index grid.
                                            sdisplay = sdisplay & evalue(sbytes(10), sbytes(9), sbytes(13) And b0123)
                                            sdisplay = EUnits(sdisplay, sbytes(13) And b0123)
                                        End If
                                        sdisplay = sdisplay & " CHB "
                                        sdisplay = sdisplay & evalue(sbytes(12), sbytes(11), sbytes(13) And b4567)
                                        sdisplay = EUnits(sdisplay, sbytes(13) And b4567)
                                        Select Case slcode
                                            Case 33
                                                sdchar = " Alarm CHA AL1"
                                            Case 34
                                                sdchar = " Alarm CHA AL2"
                                            Case 35
                                                sdchar = " Alarm CHB AL1"
                                            Case 36
                                                sdchar = " Alarm CHB AL2"
                                            Case 37
                                                sdchar = " Alarm CHA AL1 AL2"
                                            Case 38
                                                sdchar = " Alarm CHB AL1 AL2"
                                        End Select
                                    ElseIf sls = "S" Or sls = "E" Then
                                        .DataGridView1.Rows(olevent).Cells(1).Value = Edate(sbytes(3), sbytes(4), sbytes(5))
                                        .DataGridView1.Rows(olevent).Cells(2).Value = Etime(sbytes(6), sbytes(7), sbytes(8))
                                        sdisplay = ""
                                        If slcode = &H41 Then ' 65
                                            ' For a sending record, byte 9 numbers the destination
                                            ' in three groups: 0 to 2 are phones 1 to 3 for AL1, 3
                                            ' to 5 phones 1 to 3 for AL2, and 6 and 7 phones 1 and
                                            ' 2 for status, so byte 9 of 4 gives "Ph. 2 AL2. SMS
                                            ' code: " followed by byte 10.
                                            Select Case sbytes(9)
                                                Case 0, 1, 2
                                                    sdisplay = "Ph. " & sbytes(9) + 1
                                                    sdisplay = sdisplay & " AL1. SMS code: "
                                                    sdisplay = sdisplay & sbytes(10)
                                                Case 3, 4, 5
                                                    sdisplay = "Ph. " & sbytes(9) - 2
                                                    sdisplay = sdisplay & " AL2. SMS code: "
                                                    sdisplay = sdisplay & sbytes(10)
                                                Case 6, 7
                                                    sdisplay = "Ph. " & sbytes(9) - 5
                                                    sdisplay = sdisplay & " Status. " & sbytes(10)
                                            End Select
                                        ElseIf slcode = &H61 Then '97
                                            sdisplay = "Em. " & sbytes(9) + 1
                                            sdisplay = sdisplay & " Status " & sbytes(10)
                                        End If
                                        ' These codes show only the destination kind, followed by
                                        ' the signal when present.
                                        If slcode = &H42 Then ' 66
                                            sdisplay = "Ph. "
                                        ElseIf slcode = &H43 Then ' 67
                                            sdisplay = "Ph. "
                                        ElseIf slcode = &H62 Then ' 98
                                            sdisplay = "Em. "
                                        End If
                                        ' A signal value of 0 is not shown.
                                        If sbytes(11) <> 0 Then
                                            sdisplay = sdisplay & " Signal (0-30): "
                                            sdisplay = sdisplay & sbytes(11)
                                        End If
                                        Select Case slcode
                                            Case &H41 ' 65
                                                sdchar = " SMS sending"
                                            Case &H42 ' 66
                                                sdchar = " SMS sent"
                                            Case &H43 ' 67
                                                sdchar = " SMS not confirmed"
                                            Case &H61 '97
                                                sdchar = " Email sending"
                                            Case &H62 ' 98
                                                sdchar = " Email sent"
                                        End Select
                                    ElseIf sls = "I" Then
                                        Select Case slcode
                                            Case &H80 '128 ID
                                                ' Identity record: a dotted number from bytes 3 to
                                                ' 5, three two-digit values from bytes 6 to 8, three
                                                ' 16-bit numbers low byte first from bytes 9 to 14,
                                                ' and bytes 15 and 16 in the last column.
                                                sdisplay = "Version " & sbytes(3) & "." & sbytes(4) & "." & sbytes(5)
                                                sdisplay = sdisplay & " " & sbytes(6).ToString("D2") & sbytes(7).ToString("D2") & sbytes(8).ToString("D2")
                                                sdisplay = sdisplay & " Sn " & sbytes(9) + 256 * sbytes(10)
                                                sdisplay = sdisplay & " Sq " & sbytes(11) + 256 * sbytes(12)
                                                sdisplay = sdisplay & " Sl " & sbytes(13) + 256 * sbytes(14)
                                                sdchar = "Logger Type " & sbytes(15) & " Battery Calibration " & sbytes(16)
                                        End Select
                                    End If
                                    .DataGridView1.Rows(olevent).Cells(4).Value = sdisplay
                                    .DataGridView1.Rows(olevent).Cells(5).Value = sdchar
                                    .Visible = True
                                    olevent += 1
                                End If
                            End If
                            oim += 1
                        Next
                        'update records count
                        .Label2.Text = orecords & " of " & slno - 1 & " system log events"
                        .Label2.Update()
                        .DataGridView1.Update()

                        oeblock = 0
                        occs += 1
                        Vib9000Parent.ToolStripProgressBar1.Value = occs
                        ' The read ends after oilimit + 1 good requests.
                        If occs > oilimit Then Exit Do
                        ohcount += 1
                        ' After oievent requests the whole log has been covered, so the address
                        ' returns to its first page and record numbering restarts at 0; otherwise
                        ' the medium byte advances four per kilobyte with a carry into the high
                        ' byte.
                        If ohcount = oievent Then
                            oki = 0
                            ook = 2 ' back to the system log's first page
                            okm = 0
                            occ = 0
                            ohcount = 0
                            oim = 0
                        Else
                            okm = okm + 4 * oblocks
                            If okm >= 256 Then
                                okm = okm Mod 256
                                ook += 1
                            End If
                        End If
                    End If
                Loop
                .Focus()
                .DataGridView1.Focus()
            Catch ex As System.Exception
                MsgBox(ex.Message & " Unable to communicate with logger", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "Logger Connection")
                .Close()
            End Try
        End With
        ueiFormHold = Nothing
    End Sub
    ''' <summary>
    ''' Lists system log records from a file in the same SysLog grid, with no alarm filter. The file
    ''' is walked in 16-byte records until a record starts with 0 or the last byte is reached;
    ''' records starting with 255 are skipped but still numbered, so column 0 keeps each record's
    ''' position in the file. Used records fill SLarray from row 0 in file order, and decoding
    ''' follows logsyslog with the differences noted below.
    ''' </summary>
    Public Sub filesyslog(ByVal fnfilename) 'format logger file
        Dim sdisplay As String
        Dim sdbytes() As Byte
        ' The whole file is read at once; a missing or unreadable file throws here, outside the
        ' Try, to the caller.
        sdbytes = My.Computer.FileSystem.ReadAllBytes(fnfilename)
        Dim ueiFormHold = SysLog
        With ueiFormHold
            Try
                .DataGridView1.Rows.Clear()
                .DataGridView1.ColumnCount = 6
                Dim lc As Integer = 0
                Dim rc As Integer = 0
                Dim lrc As Integer = 0
                Dim lseq As Integer = 0
                Dim lcsc As Byte
                Dim sdchar, sdval As String
                ' A record whose first byte would be the file's last byte is not read. A trailing
                ' partial record makes the copy run past the array's end, and the Catch reports
                ' the file as unreadable, keeping rows already added.
                Do While (lc < sdbytes.Length - 1)
                    If sdbytes(lc) = 0 Then Exit Do
                    If sdbytes(lc) = 255 Then
                        lc += 16
                    Else
                        ' cd keeps the bytes in elements 1 to 16, the numbering logsyslog uses for
                        ' its records.
                        Dim cd(16) As Byte
                        For lcc = 1 To 16
                            cd(lcc) = sdbytes(lc)
                            .SLarray(lrc, lcc) = cd(lcc)
                            lc += 1
                        Next
                        lrc += 1
                        .Visible = True
                        .DataGridView1.Rows.Add(1)
                        ' lseq counts every record slot, skipped ones included, so the shown
                        ' number is the slot's position from 1.
                        .DataGridView1.Rows(rc).Cells(0).Value = lseq + 1
                        lcsc = cd(1)
                        sdchar = ""
                        ' Same order of tests as logsyslog, written as nonzero tests; the E test
                        ' needs both bits 5 and 6.
                        If lcsc And b4 Then
                            sdchar = "W" 'write int or start/stop
                        ElseIf (lcsc And b56) = b56 Then
                            sdchar = "E" 'emails
                        ElseIf lcsc And b5 Then
                            sdchar = "A"  'alarms
                        ElseIf lcsc And b6 Then
                            sdchar = "S"  'sms events only
                        ElseIf lcsc And b7 Then
                            sdchar = "I" 'Start
                        End If
                        ' Column 3 shows the kind letter and code as in logsyslog; a code with
                        ' none of the tested bits gets no letter and no detail.
                        .DataGridView1.Rows(rc).Cells(3).Value = sdchar & lcsc.ToString("D3")
                        sdisplay = ""
                        sdval = ""
                        If sdchar = "W" Then  'Write Interrogate T, B, O, H
                            .DataGridView1.Rows(rc).Cells(1).Value = Edate(cd(3), cd(4), cd(5))
                            .DataGridView1.Rows(rc).Cells(2).Value = Etime(cd(6), cd(7), cd(8))
                            If cd(9) And &HFF Then
                                sdval = "Logging "
                            Else
                                sdval = "Standby "
                            End If
                            sdval = sdval & " Memory: " & cd(10) & "%"
                            sdval = sdval & " Events: " & cd(11) + 256 * cd(12)
                            sdval = sdval & " Battery: " & Evolt(cd(13) + 256 * cd(14)) & "V"
                            Select Case lcsc
                                Case 17
                                    sdisplay = " Memory erased"
                                Case 18
                                    sdisplay = " System log cleared"
                                Case 19
                                    sdisplay = " Switch on"
                                Case 20
                                    sdisplay = " Modem OFF"
                                Case 21
                                    sdisplay = " Logging start"
                                Case 22
                                    sdisplay = " Logging end"
                                    Select Case cd(2)
                                        Case 1
                                            sdisplay = sdisplay & " - Keypad"
                                        Case 2
                                            sdisplay = sdisplay & " - Remote off"
                                        Case 3
                                            sdisplay = sdisplay & " - Battery Low"
                                        Case 4
                                            sdisplay = sdisplay & " - Timed off"
                                        Case 5
                                            sdisplay = sdisplay & " - Day end"
                                    End Select
                                Case 23
                                    sdisplay = " Modem Power Cycle"
                                Case 24
                                    sdisplay = " Modem Power Cycle (timeout)"
                                Case 25
                                    sdisplay = " Custom"
                                    If cd(15) And b2 Then
                                        If cd(15) And b3 Then
                                            sdisplay = sdisplay & " SMS Alarms"
                                        Else
                                            sdisplay = sdisplay & " Alarms"
                                        End If
                                    End If
                                    If cd(15) And b4 Then
                                        sdisplay = sdisplay & " SMS Status"
                                    End If
                            End Select
                        ElseIf sdchar = "A" Then
                            .DataGridView1.Rows(rc).Cells(1).Value = Edate(cd(3), cd(4), cd(5))
                            .DataGridView1.Rows(rc).Cells(2).Value = Etime(cd(6), cd(7), cd(8))
                            ' Unlike logsyslog, channel A's reading is shown here whatever bit 3
                            ' of byte 13 holds.
                            sdval = "CHA "
                            sdval = sdval & evalue(cd(10), cd(9), cd(13) And b0123)
                            sdval = EUnits(sdval, cd(13) And b0123)
                            sdval = sdval & " CHB "
                            sdval = sdval & evalue(cd(12), cd(11), cd(13) And b4567)
                            sdval = EUnits(sdval, cd(13) And b4567)
                            Select Case lcsc
                                Case 33
                                    sdisplay = " Alarm CHA AL1"
                                Case 34
                                    sdisplay = " Alarm CHA AL2"
                                Case 35
                                    sdisplay = " Alarm CHB AL1"
                                Case 36
                                    sdisplay = " Alarm CHB AL2"
                                Case 37
                                    sdisplay = " Alarm CHA AL1 AL2"
                                Case 38
                                    sdisplay = " Alarm CHB AL1 AL2"
                            End Select
                        ElseIf sdchar = "S" Or sdchar = "E" Then
                            .DataGridView1.Rows(rc).Cells(1).Value = Edate(cd(3), cd(4), cd(5))
                            .DataGridView1.Rows(rc).Cells(2).Value = Etime(cd(6), cd(7), cd(8))

                            sdval = ""
                            ' Only the sending code fills the destination text here, as "Ph. AL1:
                            ' n", "Ph. AL2: n" or "Ph. Status: n"; code 67 gets no label in the
                            ' last column.
                            If lcsc = &H41 Then ' 65
                                sdisplay = " SMS sending"
                                Select Case cd(9)
                                    Case 0, 1, 2
                                        sdval = "Ph. AL1: " & cd(9) + 1
                                        sdval = sdval & " SMS code: "
                                        sdval = sdval & cd(10)
                                    Case 3, 4, 5
                                        sdval = "Ph. AL2: " & cd(9) - 2
                                        sdval = sdval & " SMS code: "
                                        sdval = sdval & cd(10)
                                    Case 6, 7
                                        sdval = "Ph. Status: " & cd(9) - 5
                                        sdval = sdval & " SMS status "
                                End Select
                            End If
                            If cd(11) <> 0 Then
                                sdval = sdval & " Signal (0-30): "
                                sdval = sdval & cd(11)
                            End If
                            Select Case lcsc
                                Case &H41 ' 65
                                    sdisplay = " SMS sending"
                                Case &H42 ' 66
                                    sdisplay = " SMS sent"
                                Case &H61 '97
                                    sdisplay = " Email sending"
                                Case &H62 ' 98
                                    sdisplay = " Email sent"
                            End Select
                        ElseIf sdchar = "I" Then
                            Select Case lcsc
                                Case &H80 '128 ID
                                    sdval = "Version " & cd(3) & "." & cd(4) & "." & cd(5)
                                    sdval = sdval & " " & cd(6).ToString("D2") & cd(7).ToString("D2") & cd(8).ToString("D2")
                                    sdval = sdval & " Sn " & cd(9) + 256 * cd(10)
                                    sdval = sdval & " Sq " & cd(11) + 256 * cd(12)
                                    sdval = sdval & " Sl " & cd(13) + 256 * cd(14)
                                    sdisplay = "Logger Type " & cd(15) & " Battery Calibration " & cd(16)
                            End Select
                        End If
                        .DataGridView1.Rows(rc).Cells(4).Value = sdval
                        .DataGridView1.Rows(rc).Cells(5).Value = sdisplay
                        .Visible = True
                        rc += 1
                    End If
                    lseq += 1
                Loop
                ' Label2 shows the number of used records found in the file.
                .Label2.Text = lrc & " system log events"
                .Label2.Update()
                .DataGridView1.Update()
                .Focus()
                .DataGridView1.Focus()

            Catch ex As System.Exception
                MsgBox(ex.Message & " Unable to read the system log file", MsgBoxStyle.Critical, "System Log")
            End Try
        End With
        ueiFormHold = Nothing
    End Sub
#End Region
#Region "Logger Running"
    ''' <summary>
    ''' Polls the logger's running data ("C3" plus checksum) about once a second and shows it on the
    ''' run data form until FormOpen reads 0 or the logger reports it isn't in a run cycle. Each
    ''' 243-byte reply is copied, minus its first two bytes and last byte, into odata, and the flags
    ''' in odata(6) choose which channel displays are refreshed.
    ''' </summary>
    Public Sub logrunning()
        Dim data(8) As Byte
        FormOpen = 1
        Dim obytes As Integer 'number of bytes to be sent
        Dim odata() As Byte
        Dim a As Integer
        Dim volt As String
        Dim osec As Integer
        Do
            ' osec is the second at which this poll started; the wait at the end holds until it
            ' changes.
            osec = Second(TimeOfDay)
            obytes = 3 'cd1
            data(1) = 67 ' C
            data(2) = 51 ' 3 running data
            data(3) = csumbyte(data, obytes - 1)
            comm(CommPortNumber, data, obytes, 243)
            If FormOpen = 0 Then
                Exit Do
            End If
            If Incount = 243 Then
                ' Toggled on every good reply, so the button blinks while data keeps arriving.
                If logRunData.RadioButton1.Visible Then
                    logRunData.RadioButton1.Visible = False
                Else
                    logRunData.RadioButton1.Visible = True
                End If
                ReDim odata(Incount)
                StatCount = 0
                'store read incoming data as statdata bytes
                ReDim odata(Incount - 3)
                For a = 2 To Incount - 2
                    odata(a - 2) = Inbytes(a)
                    StatCount += 1
                Next
                ' Bit 6 of odata(5) clear means the logger isn't in its run cycle: the form is
                ' closed and the loop ends.
                If ((odata(5) And b6) = 0) Then 'not in run cycle
                    logRunData.Close()
                    logRunData.Dispose()
                    MsgBox("Logger not in run mode")
                    Exit Do
                End If
                logRunData.LabelEvtype.Text = odata(6)
                logRunData.Show()
                ' Offsets passed to the form's display routines index into odata; channel A uses
                ' the low nibble of odata(19) as its unit flag and channel B the high nibble.
                logRunData.DataGridDisplayA(odata, 64)
                ' A trigger type draws trigger bars from offset 20 with the trigger level from
                ' odata(10) and odata(11); a continuous type draws bars from offset 112 and maxima
                ' from offset 32.
                If (odata(6) And b4) = b4 Then 'trigger
                    logRunData.TrigBarsDisplayAB(odata, 20, 256 * odata(11) + odata(10), (odata(19) And b0123))
                ElseIf (odata(6) And b5) = b5 Then 'continuous
                    logRunData.ContBarsDisplayAB(odata, 112, (odata(19) And b0123))
                    logRunData.ContMaxDisplayA(odata, 32, (odata(19) And b0123))
                End If
                If (odata(6) And b7) = b7 Then 'channel B
                    logRunData.DataGridDisplayB(odata, 96)
                    ' Channel B uses trigger bars only when the type nibble is exactly b47; every
                    ' other channel B type is drawn as continuous.
                    If (odata(6) And b4567) = b47 Then
                        logRunData.TrigBarsDisplayAB(odata, 26, 256 * odata(13) + odata(12), (odata(19) And b4567))
                    Else
                        logRunData.ContBarsDisplayAB(odata, 176, (odata(19) And b4567))
                        logRunData.ContMaxDisplayB(odata, 32, (odata(19) And b4567))
                    End If
                End If
                ' Channel A's caption: bit 6 takes priority over the trigger and continuous bits.
                If (odata(6) And b6) = b6 Then 'MOD
                    logRunData.Label35.Text = "CH A:  VDV " & "ms" & NumbertoSuperScriptedUnicode(-1.75)
                ElseIf (odata(6) And b4) = b4 Then 'trigger
                    logRunData.Label35.Text = "CH A:  Blasting    Trigger Level: " & Eformat(evalue(odata(11), odata(10), (odata(19) And b0123))) & EUnits("", (odata(19) And b0123))
                ElseIf (odata(6) And b5) = b5 Then 'continuous
                    logRunData.Label35.Text = "CH A:  Piling      Interval: " & odata(14) & " s" 'show interval
                End If
                If ((odata(6) And b7) = b7) Then
                    If (odata(6) And b4567) = b47 Then
                        logRunData.Label39.Text = "CH B:  Blasting    Trigger Level: " & Eformat(evalue(odata(13), odata(12), (odata(19) And b4567))) & EUnits("", (odata(19) And b4567))
                    Else
                        logRunData.Label39.Text = "CH B:  Piling      Interval: " & odata(14) & " s" 'show interval
                    End If
                End If
                ' Evolt returns text; a numeric reading is clamped to 4.7 to 6.0 volts and drawn
                ' at ten bar steps per volt, so "5.8" draws 58 and "4.2" is raised to 47, while
                ' external power draws 60.
                volt = Evolt(odata(8) + 256 * odata(9))
                If volt = "External" Then
                    logRunData.Label37.Text = volt
                    logRunData.ProgressBar1.Value = 60
                Else
                    logRunData.Label37.Text = volt & " V"
                    If volt < 4.7 Then volt = 4.7
                    If volt > 6.0 Then volt = 6.0
                    logRunData.ProgressBar1.Value = volt * 10
                End If
                logRunData.Update()
                'wait for the next second
                Do
                    Application.DoEvents()
                Loop Until osec <> Second(TimeOfDay)
            End If
        Loop Until FormOpen = 0
    End Sub
#End Region
#Region "File Open ad Save Dialogs"
    ''' <summary>
    ''' Shows an open dialog starting in VibFilePath with all files selected, shows the chosen path
    ''' in a message box and returns it, or an empty string when cancelled; the file itself is not
    ''' opened.
    ''' </summary>
    Public Function FileOpenName()
        Dim rval As String = ""
        Dim dwdefname As String
        Dim dwfiltertype As String
        dwdefname = VibFilePath
        dwfiltertype = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        Dim d As New OpenFileDialog
        d.InitialDirectory = dwdefname
        d.Filter = dwfiltertype
        d.FilterIndex = 2
        d.RestoreDirectory = True
        If d.ShowDialog() = DialogResult.OK Then
            Try
                rval = d.FileName
                MsgBox(rval)

            Catch Ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & Ex.Message)
            End Try
        End If
        Return rval
    End Function
    ''' <summary>
    ''' Save counterpart with text files selected and no message box; returns the chosen path or an
    ''' empty string, without creating the file.
    ''' </summary>
    Public Function FileSaveName()
        Dim rv As String = ""
        Dim dwdefname As String
        Dim dwfiltertype As String
        dwdefname = VibFilePath
        dwfiltertype = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
        Dim d As New SaveFileDialog
        d.InitialDirectory = dwdefname
        d.Filter = dwfiltertype
        d.FilterIndex = 1
        d.RestoreDirectory = True
        If d.ShowDialog() = DialogResult.OK Then
            Try
                rv = d.FileName
            Catch Ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & Ex.Message)
            End Try
        End If
        Return rv

    End Function
#End Region
#Region "Keycheck"
    ''' <summary>
    ''' Sets KeyMode and testmode from a key file and reveals the matching menus. The file name is
    ''' relative, so it is looked up in the current working directory. The file holds each key
    ''' character at twice its character code; if it is absent, the default key is written that way,
    ''' and it matches none of the recognised keys, leaving view-only mode.
    ''' </summary>
    Public Sub Keycheck()
        Dim keycode As String = ""
        Dim keydec As String = ""
        Dim k As Integer
        Const keyfile As String = "vib.key" 'name of file holding encrypted key
        If File.Exists(keyfile) Then
            Dim objReader As New System.IO.StreamReader(keyfile)
            keycode = objReader.ReadLine
            objReader.Close()
            keydec = ""
            For k = 1 To keycode.Length
                ' Each character's code is halved to recover the key.
                keydec = keydec & Chr(Int(Asc(Mid(keycode, k, 1))) / 2)
            Next
        Else
            keydec = "UserVib"
            keycode = ""
            For k = 1 To keydec.Length
                keycode = keycode & Chr(Int(Asc(Mid(keydec, k, 1))) * 2)
            Next
            Dim objwrite As New System.IO.StreamWriter(keyfile)
            objwrite.WriteLine(keycode)
            objwrite.Close()
        End If
        ' Defaults first: view-only, no test mode, and the test and vault menus hidden; only the
        ' three recognised keys raise the mode.
        KeyMode = 0 'view vibration data only
        testmode = 0 'no test or sale of loggers
        Vib9000Parent.TestToolStripMenuItem.Visible = False 'hide master menu
        Vib9000Parent.VaultToolStripMenuItem.Visible = False
        Select Case keydec
            Case "Alrivia"
                KeyMode = 1 'vibcal check section
            Case "Production"
                KeyMode = 2 'production
            Case "Design"
                KeyMode = 3 'All
                testmode = 1
        End Select
        ' Menus are revealed cumulatively, so each mode also gets every lower mode's items.
        If KeyMode >= 1 Then
            Vib9000Parent.ToolStripSeparator11.Visible = True
            Vib9000Parent.CalibrationDateToolStripMenuItem.Visible = True
            Vib9000Parent.BatteryCalibrate.Visible = True
            Vib9000Parent.LoggerIdentityToolStripMenuItem1.Visible = True
            Vib9000Parent.LoggerTypeToolStripMenuItem1.Visible = True
            Vib9000Parent.SerialNumberToolStripMenuItem1.Visible = True
            Vib9000Parent.ModemUpdateMenuItem.Visible = True
        End If
        If KeyMode >= 2 Then
            Vib9000Parent.ToolStripSeparator12.Visible = True
            Vib9000Parent.MPUIdentity.Visible = True
            Vib9000Parent.ModemSetup.Visible = True
        End If
        If KeyMode >= 3 Then
            Vib9000Parent.TestToolStripMenuItem.Visible = True
            Vib9000Parent.VaultToolStripMenuItem.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Turns a number into superscript characters for unit labels: it is formatted with the
    ''' invariant culture, so the decimal separator is always a point, and each character is swapped
    ''' through the table. -1.75 becomes superscript minus, one, a middle dot, seven and five. A
    ''' character missing from the table, such as an exponent letter for a very large or small
    ''' number, throws KeyNotFoundException.
    ''' </summary>
    Public Function NumbertoSuperScriptedUnicode(ByVal NumToConvert As Double, Optional ByVal Format As String = "") As String
        ' sample call "ms" & NumbertoSuperScriptedUnicode(-1.75) = ms-1.75
        Dim Intermediate As String = NumToConvert.ToString(Format, Globalization.CultureInfo.InvariantCulture) 'just all characters -.0123456789
        ' The table is rebuilt on every call.
        Dim SuperscriptDict As New System.Collections.Generic.Dictionary(Of String, String)
        SuperscriptDict.Add("0", ChrW(8304))
        SuperscriptDict.Add("1", ChrW(185))
        SuperscriptDict.Add("2", ChrW(178))
        SuperscriptDict.Add("3", ChrW(179))
        SuperscriptDict.Add("4", ChrW(8308))
        SuperscriptDict.Add("5", ChrW(8309))
        SuperscriptDict.Add("6", ChrW(8310))
        SuperscriptDict.Add("7", ChrW(8311))
        SuperscriptDict.Add("8", ChrW(8312))
        SuperscriptDict.Add("9", ChrW(8313))
        SuperscriptDict.Add(".", ChrW(183))
        SuperscriptDict.Add("-", ChrW(8315))
        NumbertoSuperScriptedUnicode = ""
        For Each DIdx As Char In Intermediate
            NumbertoSuperScriptedUnicode &= SuperscriptDict(DIdx)
        Next
    End Function

#End Region
#Region "Misc Types"
    ''' <summary>
    ''' Converts a BCD byte by taking off 16 and adding 10 for each tens step: &amp;H25 (37) goes
    ''' 37, 21, 5, giving 10 + 10 + 5 = 25. A low nibble above 9 takes an extra step, so &amp;H1A
    ''' (26) ends at 20 − 6 = 14.
    ''' </summary>
    Public Function BCDtoDecimal(ByVal NumtoConvert)
        Dim Resultant As Short = 0
        Do Until NumtoConvert < 10
            NumtoConvert -= 16
            Resultant += 10
        Loop
        Resultant += NumtoConvert
        Return Resultant
    End Function
    ''' <summary>
    ''' Reverse of BCDtoDecimal, 16 per ten: 25 goes 25, 15, 5 and gives 16 + 16 + 5 = 37, which is
    ''' &amp;H25.
    ''' </summary>
    Public Function DecimaltoBCD(ByVal NumtoConvert)
        Dim Resultant As Short = 0
        Do Until NumtoConvert < 10
            NumtoConvert -= 10
            Resultant += 16
        Loop
        Resultant += NumtoConvert
        Return Resultant
    End Function
    ''' <summary>
    ''' Looks up a step value from a descending table of thresholds, where the first threshold the
    ''' input exceeds wins: 1000 fails every test down to 1007 and first exceeds 898, giving 133.
    ''' Inputs of 8000 or more give 152; 20 or less, zero and negatives included, keep the starting
    ''' 100, the same as the lowest band.
    ''' </summary>
    Public Function Patodb(ByVal PatoConvert)
        Dim lp As Short = 100
        Select Case PatoConvert
            Case Is >= 8000
                lp = 152
            Case Is > 7130
                lp = 151
            Case Is > 6352
                lp = 150
            Case Is > 5664
                lp = 149
            Case Is > 5048
                lp = 148
            Case Is > 4498
                lp = 147
            Case Is > 4009
                lp = 146
            Case Is > 3573
                lp = 145
            Case Is > 3185
                lp = 144
            Case Is > 2838
                lp = 143
            Case Is > 2530
                lp = 142
            Case Is > 2255
                lp = 141
            Case Is > 2009
                lp = 140
            Case Is > 1791
                lp = 139
            Case Is > 1596
                lp = 138
            Case Is > 1423
                lp = 137
            Case Is > 1268
                lp = 136
            Case Is > 1130
                lp = 135
            Case Is > 1007
                lp = 134
            Case Is > 898
                lp = 133
            Case Is > 800
                lp = 132
            Case Is > 713
                lp = 131
            Case Is > 635
                lp = 130
            Case Is > 566
                lp = 129
            Case Is > 505
                lp = 128
            Case Is > 450
                lp = 127
            Case Is > 410
                lp = 126
            Case Is > 357
                lp = 125
            Case Is > 318
                lp = 124
            Case Is > 284
                lp = 123
            Case Is > 253
                lp = 122
            Case Is > 225
                lp = 121
            Case Is > 201
                lp = 120
            Case Is > 179
                lp = 119
            Case Is > 160
                lp = 118
            Case Is > 142
                lp = 117
            Case Is > 127
                lp = 116
            Case Is > 113
                lp = 115
            Case Is > 101
                lp = 114
            Case Is > 90
                lp = 113
            Case Is > 80
                lp = 112
            Case Is > 71
                lp = 111
            Case Is > 63
                lp = 110
            Case Is > 57
                lp = 109
            Case Is > 50
                lp = 108
            Case Is > 45
                lp = 107
            Case Is > 41
                lp = 106
            Case Is > 36
                lp = 105
            Case Is > 32
                lp = 104
            Case Is > 28
                lp = 103
            Case Is > 25
                lp = 102
            Case Is > 22
                lp = 101
            Case Is > 20
                lp = 100
        End Select
        Patodb = lp
    End Function
    ''' <summary>
    ''' Maps 1 to Monday's abbreviation through 7 to Sunday's; any other value gives an empty
    ''' string.
    ''' </summary>
    Public Function DayofWeek(ByVal DayNum)
        Dim WeekDay As String
        WeekDay = ""
        Select Case DayNum
            Case 1
                WeekDay = "Mon"
            Case 2
                WeekDay = "Tue"
            Case 3
                WeekDay = "Wed"
            Case 4
                WeekDay = "Thu"
            Case 5
                WeekDay = "Fri"
            Case 6
                WeekDay = "Sat"
            Case 7
                WeekDay = "Sun"
        End Select
        DayofWeek = WeekDay
    End Function
#End Region
End Module
