' Vib9000Logger: a stand-in for the vibration logger (the device), so that every logger menu of
' Vib9000 can run on a machine without one. It is not the logger's firmware: it keeps a small state
' (flash image, clock, settings) and computes every reply from it. The program reaches it over TCP
' (Logger > Remote Connect) or as a serial port through a pty bridge (socat, see README).
'
'   mono Vib9000Logger.exe [PORT] [noevents] [nomodem] [badrows] [fullsyslog] [erased]
'     PORT      TCP port on 127.0.0.1 (default 4660); several connections at once
'     noevents  start with an empty memory (no events, index pointers 0, empty system log)
'     nomodem   no modem battery: FE v answers 11 bytes instead of 15
'     badrows   index rows 7-10 after the six events, copies of event 6's row: 7 with a wrong sum
'               (byte 6), 8 erased (bytes 9-10 = 255), 9 of zero size (byte 7 = 0), 10 intact
'     fullsyslog a full system log: 4096 "Switch on" records written before the usual ones, which
'               overwrite the oldest
'     erased    short events 7-32 after the six, then rows 1-16 erased (255) and first event 17: a
'               logger whose oldest events are gone
'
' Framing: requests are Outbyte(1..n) of the program, the last byte = sum of the others mod 256
' (none for "i"). A request with a wrong sum, or unknown, gets no reply. Replies end with the same
' kind of sum byte. Lengths (including the sum byte) are those the callers read:
'   i                      -> 41: 16 chars model text with the maker's name + 24 chars serial, sum
'   C1 255                 -> 10: "C1" s m h weekday d m y (BCD; weekday 1 = Monday .. 7), sum
'   C1 s m h wd d m y      -> 10: sets the clock, answers the new time as above
'   C2                     -> 59: "C2" + 56 status bytes + sum
'   C3                     -> 243: "C3" + 240 running bytes + sum
'   CA 6 flags enab        -> 9: "CA" flags enab seq(lo,hi) count(lo,hi) sum; flags &H80 clears the
'                             log (which then holds one "System log cleared" record); count &HFFFF
'                             = empty log
'   CB                     -> 19: "CB" + 16 brief bytes + sum
'   CC 5 0                 -> 67: "CC" + 64 GPS bytes + sum
'   C8 6 hi lo             -> 69: "C8" hi lo + index row (64 bytes) + sum
'   F4 cs ho mo lo n       -> 8 + n*1024: "F4" cs ho mo lo n, n*1024 flash bytes from address
'                             cs*2^24 + ho*65536 + mo*256 + lo, sum
'   254 v 8 sn(lo,hi) bat mbat -> 15 (11 with nomodem): 254 "v" bat mbat, logger: previous offset,
'                             reading(lo,hi), new offset, modem: previous offset, reading(lo,hi),
'                             new offset, 0, 0, sum (11: first 8 as above, 0, 0, sum). 0 in bat/mbat
'                             calibrates that battery, 128 leaves it. Factory commands (254 ..)
'                             are answered only when sn is this logger's serial.
'   Engineering tools (logcalibrate, LogIdent, LogType, logSerial, LogBSN, PSDLModemUtil, bootload):
'   254 d 8 sn(lo,hi) month year-2000  -> 8: calibration due set (status 16-17)
'   254 n 22 sn(lo,hi) 16 chars        -> 22: identity set (status 32-47)
'   254 t 7 sn(lo,hi) type             -> 7: logger type set (status 14)
'   254 s 8 sn(lo,hi) new sn(lo,hi)    -> 8: serial number set (status 0-1)
'   254 b 8 sn(lo,hi) bsn(lo,hi)       -> 8: board serial number set (status 20-21)
'   254 u len sn(lo,hi) block(lo,hi) data(len-8) -> len: modem update block; block 0 starts a new
'                             update, each later block must be the next one
'     each answered: the request's first five bytes, then the value now held in the payload's
'     place (u: the block number and the bytes stored for it), sum
'   :LLAAAATT...CC sum       -> 3: "B2" + the request's sum byte. Boot loader record: one line of
'                             an Intel HEX file (11 + 2*LL chars) and the sum of its bytes; answered
'                             only when the line's own HEX checksum is right. The boot loader keeps
'                             the records; the end record (type 01) writes them to firmware.hex in
'                             the working folder.
'
' Status C2 (StatData index = reply byte - 2):
'   0-1 serial  2-3 last event number (0 = none)  4-5 va (memory format count)
'   6 options: &H01 channel A, &H02 channel B, &H04 air overpressure, &H40 GPS (bits as Echan)
'   7 logging (1) / standby (0)  8-9 battery (raw, as Evolt)  10-13 next free flash address lo, mo,
'   ho, cs (as EMemPnt / eMemPercent)  14 logger type  15 firmware version (x.y as 10*x+y)
'   16-17 calibration due month, year-2000  18-19 first event number  20-21 board serial number
'   22 logger battery calibration offset  23 modem battery calibration offset
'   24-25 system log record count  26-31 0  32-47 identity text (16 chars)  48-55 0
' Flash: index rows of 64 bytes at row*64 from 0 (row 0 unused, row n = event n); system log
'   records of 16 bytes from 2*65536; events from 3*65536 on, each starting on a 1024-byte block.
' Index row (bytes numbered 1..64 as logindex does): 1-4 event address lo, mo, ho, cs; 5 type
'   (header byte 6); 6 = sum of 1-5; 7 = 1 (complete); 8 = 0; 9-10 size in 256-byte blocks;
'   11-13 date d m y, 14-16 time h m s (BCD); 17 units (header byte 12); 18 0; 19-24 channel A
'   peaks L, V, T (lo,hi; counts of the unit); 25-30 channel B peaks; 31-32 air overpressure
'   maximum (0.1 Pa, lo,hi); 33-48 0; 49-64 location (16 chars, 255 when none).
' Event header (256 bytes, as evheadload and ExportEvent read it): 2-3 number, 4-5 serial, 6 type,
'   8-9 trigger level (counts), 10-11 calibration due month, year-2000, 12 units (low nibble A,
'   high nibble B: 1 = mm/s, 8 = VDV in m/s^1.75, which a VDV event has on A), 13 record
'   interval in s (hourly types), 14 VDV period (1 = 16 h), 16-18 start d m y, 19-21 start h m s,
'   24-27 event address, 28-31 address of the first hour block (255 x4 = none), 32-33 size in
'   256-byte blocks, 36-38 end d m y, 39-41 end h m s, 44-49 period VDV X,Y,Z and 50-55 event VDV
'   (lo,hi, 0.001 m/s^1.75), 46-47 air overpressure
'   maximum (0.1 Pa, lo,hi) in waveform events, 64-79 location (255 = none), 82-83 firmware
'   version, 128-151 channel A and 152-175 channel B: per axis L, V, T the PPV, frequency word
'   (500/Hz), acceleration (0.0025 g), displacement (0.00625 mm), each hi,lo; 192 GPS flag (8 =
'   position, 255 = no GPS), 193.. GPS text "utc,lat,ns,long,we,fix,sats,hdop" ended by 255.
' Event data after the header: waveforms (&H10, &H90) are records at 1000 per second of big-endian
'   signed words: A L,V,T [B L,V,T] [air overpressure 0.1 Pa]. Hourly types (&H30, &H20, &HA0,
'   &H40) hold one record per interval (30 s for VDV) of L,V,T words [B L,V,T for &HA0]; at the
'   end of every hour a 32-byte hour block: 0-1 = &H80 &H01, 28-31 address of the next block
'   (255 x4 = last); contour (&H20/&HA0): 8-9 A maximum (hi,lo) 10-12 its time s m h 13-15 date
'   d m y, 16-17 B (or &H30's channel) maximum (hi,lo) 18-20 time s m h 21-23 date d m y;
'   VDV: 8-13 hour VDV X,Y,Z (lo,hi, 0.001 m/s^1.75) 14-15 hour, minute the block closed, 21-23
'   date. The next hour's records follow the block.
' Running record C3 (odata index = reply byte - 2): 0-1 serial 2-3 events 4 memory % 5 flags
'   (&H40 = logging) 6 mode (&H10 trigger, &H20 continuous, &H40 VDV, &H80 channel B; low nibble as
'   status byte 6) 7 seconds counter 8-9 battery raw 10-11 trigger level A 12-13 trigger level B
'   (counts) 14 interval s 15-17 time h m s (BCD) 19 units; 20-25 A and 26-31 B current peaks
'   L,V,T; 32-37 A and 38-43 B maxima since start L,V,T; 64 (A) and 96 (B): L,V,T each PPV,
'   frequency word, then A's air overpressure at 76-77; 112 (A) and 176 (B): the last 10 interval
'   peaks, oldest first, each L,V,T. All words lo,hi in counts of the unit in byte 19.
' Brief status CB: the 16-byte system log "W" record the logger would write now (code 16).
' System log record (16 bytes, numbered 1..16 as logsyslog does): 1 code, 2 reason, 3-5 date
'   d m y, 6-8 time h m s (BCD); "W" codes: 9 logging, 10 memory %, 11-12 events, 13-14 battery;
'   alarms (33..): 9-10 A value, 11-12 B value (lo,hi), 13 units; &H80 ID: 3-5 version,
'   6-8 build date y m d, 9-10 serial, 11-12 sequence, 13-14 records, 15 type, 16 battery offset.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Logger
    Const FlashSize As Integer = 16 * 1024 * 1024
    Const SysLogBase As Integer = 2 * 65536
    Const SysLogMax As Integer = 4096
    Const EventBase As Integer = 3 * 65536
    Const Maker As String = "Alrivia V9000   "

    ' ---- State (read and changed only under Gate) ----
    ReadOnly Gate As New Object
    ReadOnly Flash(FlashSize - 1) As Byte
    Dim ClockBase As DateTime            ' logger time at ClockSetAt
    Dim ClockSetAt As DateTime
    Dim Serial As Integer = 2051
    Dim Identity As String = "Site Monitor 1  "
    Dim LoggerType As Integer = 2
    Dim Firmware As Integer = 31          ' 3.1
    Dim CalDueMonth As Integer = 6
    Dim CalDueYear As Integer = 27        ' year - 2000
    Dim BoardSerial As Integer = 40961
    Dim Va As Integer = 1
    Dim Options As Integer = &H47         ' A, B, air overpressure, GPS
    Dim Logging As Boolean = True
    Dim LoggingSince As DateTime
    Dim Location As String = "Stand-in Site   " ' written into new events (header 64-79)
    Dim ModemFitted As Boolean = True
    Dim ModemPhones() As String = {"", "", ""}
    Dim Battery As Integer = 699          ' raw, Evolt gives 5.8 V
    Dim ModemBattery As Integer = 705
    Dim BatOffset As Integer = 128
    Dim ModemBatOffset As Integer = 128
    Dim Units As Integer = &H11           ' mm/s on both channels
    Dim TriggerA As Integer = 200         ' counts (5 mm/s)
    Dim TriggerB As Integer = 200
    Dim Interval As Integer = 60
    Dim FirstEvent As Integer = 0
    Dim LastEvent As Integer = 0
    Dim NextFree As Integer = EventBase
    Dim SysLogCount As Integer = 0        ' records in the log
    Dim SysLogSeq As Integer = 0          ' records ever written
    Dim SysLogNext As Integer = 0         ' where the next record goes
    Dim SysLogEnable As Integer = &HF0

    Public Sub Main(ByVal args() As String)
        Dim port As Integer = 4660
        Dim makeEvents As Boolean = True
        For Each a As String In args
            If IsNumeric(a) Then port = CInt(a)
            If a = "noevents" Then makeEvents = False
            If a = "nomodem" Then ModemFitted = False
        Next
        SyncLock Gate
            For i As Integer = 0 To FlashSize - 1
                Flash(i) = 255
            Next
            ClockBase = DateTime.Now
            ClockSetAt = DateTime.Now
            LoggingSince = DateTime.Now
            If args.Contains("fullsyslog") Then
                For i As Integer = 1 To SysLogMax
                    AddSysLog(19, 0)
                Next
            End If
            If makeEvents Then
                AddSysLog(&H80, 0)
                AddSysLog(19, 0)
                RecordStartEvents()
                If args.Contains("badrows") Then AddBadRows()
                If args.Contains("erased") Then AddErasedRows()
                AddSysLog(21, 0)
            End If
        End SyncLock
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Vib9000Logger (stand-in logger) listening on 127.0.0.1:" & port)
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Sub

#Region "Connections and framing"
    ' One thread per connection. Bytes are collected until a whole request is in; a partial request
    ' left for half a second is dropped so the next request starts clean.
    Sub Serve(ByVal client As TcpClient)
        Dim buf As New List(Of Byte)
        Try
            Dim stream As NetworkStream = client.GetStream()
            Dim chunk(65535) As Byte
            Do
                If Not client.Client.Poll(500000, SelectMode.SelectRead) Then
                    buf.Clear()
                    Continue Do
                End If
                Dim n As Integer = stream.Read(chunk, 0, chunk.Length)
                If n <= 0 Then Exit Do
                For i As Integer = 0 To n - 1
                    buf.Add(chunk(i))
                Next
                Do While buf.Count > 0
                    Dim need As Integer = RequestLength(buf)
                    If need < 0 Then
                        buf.RemoveAt(0)
                        Continue Do
                    End If
                    If need = 0 OrElse buf.Count < need Then Exit Do
                    Dim req() As Byte = buf.GetRange(0, need).ToArray()
                    buf.RemoveRange(0, need)
                    Dim ans() As Byte = Nothing
                    If req.Length = 1 OrElse Sum(req, req.Length - 1) = req(req.Length - 1) Then
                        SyncLock Gate
                            ans = Answer(req)
                        End SyncLock
                    End If
                    If ans IsNot Nothing Then stream.Write(ans, 0, ans.Length)
                Loop
            Loop
        Catch ex As Exception
        End Try
        client.Close()
    End Sub

    ' Length of the request at the start of buf: -1 = not a request start, 0 = more bytes needed.
    Function RequestLength(ByVal b As List(Of Byte)) As Integer
        Select Case b(0)
            Case AscW("i"c)
                Return 1
            Case AscW("C"c)
                If b.Count < 2 Then Return 0
                Select Case ChrW(b(1))
                    Case "2"c, "3"c, "B"c
                        Return 3
                    Case "1"c
                        If b.Count < 3 Then Return 0
                        Return If(b(2) = 255, 4, 10)
                End Select
                If b.Count < 3 Then Return 0
                Return If(b(2) >= 3, b(2), -1)     ' C + letter, length, payload, sum
            Case AscW("F"c)
                If b.Count < 2 Then Return 0
                Return If(b(1) = AscW("4"c), 8, -1)
            Case 254
                If b.Count < 3 Then Return 0
                Return If(b(2) >= 3, b(2), -1)     ' 254 + letter, length, serial, payload, sum
            Case AscW(":"c)                         ' boot loader record (bootload)
                If b.Count < 3 Then Return 0
                Dim ll As Integer
                If Not Integer.TryParse(ChrW(b(1)) & ChrW(b(2)), Globalization.NumberStyles.HexNumber, Nothing, ll) Then Return -1
                Return 12 + 2 * ll
        End Select
        Return -1
    End Function

    Function Sum(ByVal b As IList(Of Byte), ByVal count As Integer) As Byte
        Dim s As Integer = 0
        For i As Integer = 0 To count - 1
            s += b(i)
        Next
        Return CByte(s Mod 256)
    End Function

    ' A reply: the given bytes followed by their sum.
    Function Reply(ByVal bytes As List(Of Byte)) As Byte()
        bytes.Add(Sum(bytes, bytes.Count))
        Return bytes.ToArray()
    End Function

    Function Head(ByVal text As String) As List(Of Byte)
        Dim l As New List(Of Byte)
        For Each c As Char In text
            l.Add(CByte(AscW(c) And 255))
        Next
        Return l
    End Function
#End Region

#Region "Dispatcher"
    ' The reply to one whole request whose sum is right, or Nothing for no reply.
    Function Answer(ByVal q() As Byte) As Byte()
        Dim key As String
        If q(0) = 254 Then
            key = "FE" & ChrW(q(1))
            If q.Length < 6 OrElse q(3) + 256 * q(4) <> Serial Then Return Nothing
        ElseIf q(0) = AscW(":"c) Then
            key = ":"
        ElseIf q.Length = 1 Then
            key = ChrW(q(0))
        Else
            key = ChrW(q(0)) & ChrW(q(1))
        End If
        Select Case key
            Case "i"
                Dim r As List(Of Byte) = Head(Maker & Left(CStr(Serial) & Space(24), 24))
                Return Reply(r)
            Case "C1"
                If q.Length = 10 Then SetClock(q)
                Dim r As List(Of Byte) = Head("C1")
                r.AddRange(ClockBytes(ClockNow()))
                Return Reply(r)
            Case "C2"
                Dim r As List(Of Byte) = Head("C2")
                r.AddRange(StatusBytes())
                Return Reply(r)
            Case "C3"
                Dim r As List(Of Byte) = Head("C3")
                r.AddRange(RunningBytes())
                Return Reply(r)
            Case "CA"
                Dim flags As Integer = q(3), enab As Integer = q(4)
                If (flags And 1) <> 0 Then SysLogEnable = enab
                If (flags And &H80) <> 0 Then ClearSysLog()
                Dim r As List(Of Byte) = Head("CA")
                r.Add(CByte(flags)) : r.Add(CByte(enab))
                AddWord(r, SysLogSeq)
                AddWord(r, If(SysLogCount = 0, &HFFFF, SysLogCount))
                Return Reply(r)
            Case "CB"
                Dim r As List(Of Byte) = Head("CB")
                r.AddRange(WRecord(16, 0))
                Return Reply(r)
            Case "CC"
                Dim r As List(Of Byte) = Head("CC")
                r.AddRange(GpsBytes(ClockNow(), 64))
                Return Reply(r)
            Case "C8"
                Dim row As Integer = (256 * q(3) + q(4)) Mod 2048
                Dim r As List(Of Byte) = Head("C8")
                r.Add(q(3)) : r.Add(q(4))
                For i As Integer = 0 To 63
                    r.Add(Flash(row * 64 + i))
                Next
                Return Reply(r)
            Case "F4"
                Dim addr As Long = CLng(q(2)) * 16777216 + CLng(q(3)) * 65536 + CLng(q(4)) * 256 + q(5)
                Dim r As New List(Of Byte)(q.Take(7))
                For i As Long = 0 To CLng(q(6)) * 1024 - 1
                    r.Add(Flash(CInt((addr + i) Mod FlashSize)))
                Next
                Return Reply(r)
            Case "FEv"
                Return BatteryCalibration(q(5), q(6))

                ' ---- Commands of the other forms: one block each below, marked with the form names ----

                ' ---- logcalibrate, LogIdent, LogType, logSerial, LogBSN, PSDLModemUtil, bootload ----
            Case "FEd", "FEn", "FEt", "FEs", "FEb", "FEu"
                Return FactorySet(q)
            Case ":"
                Return BootRecord(q)

                ' ---- operate, LogLocation, ModemSet, LogRestart (logger windows) ----
                ' CO 5 action sum         -> 4: "CO" state (1 logging, 0 standby) sum. action 1 starts
                '                            logging (log code 21), 2 stops it: the session's event is
                '                            recorded (with the location set now) and log code 22,
                '                            reason 2 "Remote off" written; 0 only reads.
                ' CL 21 flag name(16) sum -> 19: "CL" name(16) sum; flag 1 sets the location that new
                '                            events get in header bytes 64-79 (index row 49-64).
                ' CM 53 flag ph1 ph2 ph3 sum (16 chars each) -> 51: "CM" ph1 ph2 ph3 sum; flag 1 sets
                '                            the alarm numbers. No modem ("nomodem"): 4: "CM" 255 sum.
                ' CR 4 sum                -> 4: "CR" 0 sum; the logger restarts: log records &H80
                '                            (identity) and 19 (switch on), then 21 if it was logging.
            Case "CO"
                If q(3) = 1 AndAlso Not Logging Then
                    Logging = True
                    LoggingSince = DateTime.Now
                    AddSysLog(21, 0)
                ElseIf q(3) = 2 AndAlso Logging Then
                    Logging = False
                    RecordWaveform(&H15, ClockNow(), Location, (Options And &H40) <> 0, 1024)
                    AddSysLog(22, 2)
                End If
                Dim r As List(Of Byte) = Head("CO")
                r.Add(If(Logging, 1, 0))
                Return Reply(r)
            Case "CL"
                If q.Length <> 21 Then Return Nothing
                If q(3) = 1 Then Location = New String(q.Skip(4).Take(16).Select(Function(b) ChrW(b)).ToArray())
                Dim r As List(Of Byte) = Head("CL")
                r.AddRange(Head(Location))
                Return Reply(r)
            Case "CM"
                If q.Length <> 53 Then Return Nothing
                If Not ModemFitted Then Return Reply(New List(Of Byte) From {67, 77, 255})
                Dim r As List(Of Byte) = Head("CM")
                For p As Integer = 0 To 2
                    If q(3) = 1 Then ModemPhones(p) = New String(q.Skip(4 + 16 * p).Take(16).Select(Function(b) ChrW(b)).ToArray())
                    r.AddRange(Head(Left(ModemPhones(p) & Space(16), 16)))
                Next
                Return Reply(r)
            Case "CR"
                AddSysLog(&H80, 0)
                AddSysLog(19, 0)
                If Logging Then
                    LoggingSince = DateTime.Now
                    AddSysLog(21, 0)
                End If
                Return Reply(New List(Of Byte) From {67, 82, 0})
                ' ---- end of the logger windows' block ----

        End Select
        Return Nothing
    End Function
#End Region

#Region "Replies built from state"
    Function ClockNow() As DateTime
        Return ClockBase + (DateTime.Now - ClockSetAt)
    End Function

    Function Bcd(ByVal v As Integer) As Byte
        Return CByte((v \ 10) * 16 + v Mod 10)
    End Function

    Function FromBcd(ByVal b As Byte) As Integer
        Return (b \ 16) * 10 + (b And 15)
    End Function

    ' s m h weekday(1 = Monday) d m y, BCD.
    Function ClockBytes(ByVal t As DateTime) As Byte()
        Return {Bcd(t.Second), Bcd(t.Minute), Bcd(t.Hour), Bcd((CInt(t.DayOfWeek) + 6) Mod 7 + 1), Bcd(t.Day), Bcd(t.Month), Bcd(t.Year - 2000)}
    End Function

    Sub SetClock(ByVal q() As Byte)
        Try
            ClockBase = New DateTime(2000 + FromBcd(q(8)), FromBcd(q(7)), FromBcd(q(6)), FromBcd(q(4)), FromBcd(q(3)), FromBcd(q(2)))
            ClockSetAt = DateTime.Now
        Catch ex As ArgumentException
        End Try
    End Sub

    Sub AddWord(ByVal l As List(Of Byte), ByVal v As Integer)
        l.Add(CByte(v And 255))
        l.Add(CByte((v >> 8) And 255))
    End Sub

    Function MemoryPercent() As Integer
        Return CInt(100L * NextFree \ FlashSize)
    End Function

    Function StatusBytes() As Byte()
        Dim s(55) As Byte
        s(0) = CByte(Serial And 255) : s(1) = CByte(Serial >> 8)
        s(2) = CByte(LastEvent And 255) : s(3) = CByte(LastEvent >> 8)
        s(4) = CByte(Va And 255) : s(5) = CByte(Va >> 8)
        s(6) = CByte(Options)
        s(7) = If(Logging, 1, 0)
        s(8) = CByte(Battery And 255) : s(9) = CByte(Battery >> 8)
        s(10) = CByte(NextFree And 255) : s(11) = CByte((NextFree >> 8) And 255)
        s(12) = CByte((NextFree >> 16) And 255) : s(13) = CByte(NextFree >> 24)
        s(14) = CByte(LoggerType) : s(15) = CByte(Firmware)
        s(16) = CByte(CalDueMonth) : s(17) = CByte(CalDueYear)
        s(18) = CByte(FirstEvent And 255) : s(19) = CByte(FirstEvent >> 8)
        s(20) = CByte(BoardSerial And 255) : s(21) = CByte(BoardSerial >> 8)
        s(22) = CByte(BatOffset) : s(23) = CByte(ModemBatOffset)
        s(24) = CByte(SysLogCount And 255) : s(25) = CByte(SysLogCount >> 8)
        Dim id As String = Left(Identity & Space(16), 16)
        For i As Integer = 0 To 15
            s(32 + i) = CByte(AscW(id(i)) And 255)
        Next
        Return s
    End Function

    ' GPS block: flag (8 = position) then "utc,lat,ns,long,we,fix,sats,hdop", 255 to the end.
    Function GpsBytes(ByVal t As DateTime, ByVal size As Integer) As Byte()
        Dim g(size - 1) As Byte
        For i As Integer = 0 To size - 1
            g(i) = 255
        Next
        If (Options And &H40) = 0 Then Return g
        Dim u As DateTime = t.ToUniversalTime()
        Dim text As String = u.ToString("HHmmss") & ",5130." & (1234 + t.Second).ToString("0000") & ",N,00007." & (5678 + t.Minute).ToString("0000") & ",W,1,08,0.9"
        g(0) = 8
        For i As Integer = 0 To Math.Min(text.Length, size - 2) - 1
            g(1 + i) = CByte(AscW(text(i)))
        Next
        Return g
    End Function

    ' A live vibration level that moves every second: a slow swell with a fast ripple per axis.
    Function LiveLevel(ByVal sec As Double, ByVal axis As Integer) As Integer
        Return CInt(60 + 50 * Math.Abs(Math.Sin(sec / 7.0 + axis)) + 25 * Math.Abs(Math.Sin(sec * 1.3 + 2 * axis)))
    End Function

    Function RunningBytes() As Byte()
        Dim o(239) As Byte
        Dim t As DateTime = ClockNow()
        Dim sec As Double = Math.Floor((DateTime.Now - LoggingSince).TotalSeconds)
        o(0) = CByte(Serial And 255) : o(1) = CByte(Serial >> 8)
        o(2) = CByte(LastEvent And 255) : o(3) = CByte(LastEvent >> 8)
        o(4) = CByte(MemoryPercent())
        o(5) = If(Logging, &H40, 0)
        o(6) = CByte(&H10 Or &H80 Or (Options And 15))
        o(7) = CByte(CLng(sec) Mod 256)
        o(8) = CByte(Battery And 255) : o(9) = CByte(Battery >> 8)
        o(10) = CByte(TriggerA And 255) : o(11) = CByte(TriggerA >> 8)
        o(12) = CByte(TriggerB And 255) : o(13) = CByte(TriggerB >> 8)
        o(14) = CByte(Interval)
        o(15) = Bcd(t.Hour) : o(16) = Bcd(t.Minute) : o(17) = Bcd(t.Second)
        o(19) = CByte(Units)
        If Not Logging Then Return o
        For ch As Integer = 0 To 1
            For ax As Integer = 0 To 2
                Dim lv As Integer = LiveLevel(sec, ax + 3 * ch)
                Dim mx As Integer = 0
                For k As Integer = 0 To CInt(Math.Min(sec, 600))
                    mx = Math.Max(mx, LiveLevel(sec - k, ax + 3 * ch))
                Next
                PutLE(o, 20 + 6 * ch + 2 * ax, lv)
                PutLE(o, 32 + 6 * ch + 2 * ax, mx)
                PutLE(o, 64 + 32 * ch + 4 * ax, lv)
                PutLE(o, 66 + 32 * ch + 4 * ax, 500 \ (8 + 3 * ax + ch))
                For k As Integer = 0 To 9
                    PutLE(o, 112 + 64 * ch + 6 * k + 2 * ax, LiveLevel(sec - (9 - k) * Interval, ax + 3 * ch))
                Next
            Next
        Next
        PutLE(o, 76, CInt(200 + 150 * Math.Abs(Math.Sin(sec / 5.0))))
        Return o
    End Function

    ' FE v: battery calibration. 0 calibrates that battery to the 6.00 V reference, 128 leaves it.
    Function BatteryCalibration(ByVal bat As Byte, ByVal mbat As Byte) As Byte()
        Dim r As New List(Of Byte)(New Byte() {254, 118, bat, mbat})
        Dim prev As Integer = BatOffset
        If bat = 0 Then BatOffset = Math.Max(0, Math.Min(255, 128 + Battery - 657))
        r.Add(CByte(prev)) : AddWord(r, Battery) : r.Add(CByte(BatOffset))
        If ModemFitted Then
            prev = ModemBatOffset
            If mbat = 0 Then ModemBatOffset = Math.Max(0, Math.Min(255, 128 + ModemBattery - 657))
            r.Add(CByte(prev)) : AddWord(r, ModemBattery) : r.Add(CByte(ModemBatOffset))
        End If
        r.Add(0) : r.Add(0)
        Return Reply(r)
    End Function
#End Region

#Region "Engineering tools (logcalibrate, LogIdent, LogType, logSerial, LogBSN, PSDLModemUtil, bootload)"
    ReadOnly ModemUpdate As New List(Of Byte)   ' modem update bytes received
    Dim ModemBlocks As Integer = 0              ' blocks received in this update
    ReadOnly BootRecords As New List(Of String) ' boot loader records received

    ' A factory command whose serial is this logger's: applies it and echoes the value now held.
    Function FactorySet(ByVal q() As Byte) As Byte()
        Dim held As New List(Of Byte)
        Select Case ChrW(q(1))
            Case "d"c
                If q.Length <> 8 Then Return Nothing
                CalDueMonth = q(5) : CalDueYear = q(6)
                held.Add(CByte(CalDueMonth)) : held.Add(CByte(CalDueYear))
            Case "n"c
                If q.Length <> 22 Then Return Nothing
                Identity = ""
                For i As Integer = 5 To 20
                    Identity &= ChrW(q(i))
                Next
                held.AddRange(Head(Identity))
            Case "t"c
                If q.Length <> 7 Then Return Nothing
                LoggerType = q(5)
                held.Add(CByte(LoggerType))
            Case "s"c
                If q.Length <> 8 Then Return Nothing
                Serial = q(5) + 256 * q(6)
                AddWord(held, Serial)
            Case "b"c
                If q.Length <> 8 Then Return Nothing
                BoardSerial = q(5) + 256 * q(6)
                AddWord(held, BoardSerial)
            Case "u"c
                If q.Length < 9 Then Return Nothing
                Dim block As Integer = q(5) + 256 * q(6)
                If block = 0 Then ModemUpdate.Clear() : ModemBlocks = 0
                If block <> ModemBlocks Then Return Nothing
                ModemUpdate.AddRange(q.Skip(7).Take(q.Length - 8))
                ModemBlocks += 1
                AddWord(held, block)
                held.AddRange(ModemUpdate.Skip(ModemUpdate.Count - (q.Length - 8)))
        End Select
        Dim r As New List(Of Byte)(q.Take(5))
        r.AddRange(held)
        Return Reply(r)
    End Function

    ' A boot loader record: kept when its Intel HEX checksum is right, answered "B2" + its sum byte.
    Function BootRecord(ByVal q() As Byte) As Byte()
        Dim line As String = ""
        Dim check As Integer = 0
        For i As Integer = 0 To q.Length - 2
            line &= ChrW(q(i))
        Next
        For i As Integer = 1 To line.Length - 2 Step 2
            Dim v As Integer
            If Not Integer.TryParse(line.Substring(i, 2), Globalization.NumberStyles.HexNumber, Nothing, v) Then Return Nothing
            check += v
        Next
        If check Mod 256 <> 0 Then Return Nothing
        BootRecords.Add(line)
        If line.Substring(7, 2) = "01" Then
            File.WriteAllLines("firmware.hex", BootRecords)
            BootRecords.Clear()
        End If
        Return New Byte() {66, 50, q(q.Length - 1)}
    End Function
#End Region

#Region "System log"
    ' The 16-byte "W" record (interrogate, start/stop ...) for the logger's state now.
    Function WRecord(ByVal code As Integer, ByVal reason As Integer) As Byte()
        Dim r(15) As Byte
        Dim c() As Byte = ClockBytes(ClockNow())
        r(0) = CByte(code) : r(1) = CByte(reason)
        r(2) = c(4) : r(3) = c(5) : r(4) = c(6)
        r(5) = c(2) : r(6) = c(1) : r(7) = c(0)
        r(8) = If(Logging, 1, 0)
        r(9) = CByte(MemoryPercent())
        r(10) = CByte(LastEvent And 255) : r(11) = CByte(LastEvent >> 8)
        r(12) = CByte(Battery And 255) : r(13) = CByte(Battery >> 8)
        r(14) = 0 : r(15) = 0
        Return r
    End Function

    Sub WriteSysLog(ByVal r() As Byte)
        Array.Copy(r, 0, Flash, SysLogBase + 16 * SysLogNext, 16)
        SysLogNext = (SysLogNext + 1) Mod SysLogMax
        SysLogSeq += 1
        SysLogCount = Math.Min(SysLogCount + 1, SysLogMax)
    End Sub

    ' Codes 16-25 take the "W" layout; &H80 the identity record.
    Sub AddSysLog(ByVal code As Integer, ByVal reason As Integer)
        If code = &H80 Then
            Dim r(15) As Byte
            r(0) = &H80 : r(2) = CByte(Firmware \ 10) : r(3) = CByte(Firmware Mod 10) : r(4) = 0
            r(5) = 24 : r(6) = 11 : r(7) = 5
            r(8) = CByte(Serial And 255) : r(9) = CByte(Serial >> 8)
            r(10) = CByte(SysLogSeq And 255) : r(11) = CByte((SysLogSeq >> 8) And 255)
            r(12) = CByte(SysLogCount And 255) : r(13) = CByte(SysLogCount >> 8)
            r(14) = CByte(LoggerType) : r(15) = CByte(BatOffset)
            WriteSysLog(r)
        Else
            WriteSysLog(WRecord(code, reason))
        End If
    End Sub

    ' An alarm record (codes 33-38) for a recorded event.
    Sub AddAlarm(ByVal code As Integer, ByVal t As DateTime, ByVal a As Integer, ByVal b As Integer)
        Dim r(15) As Byte
        Dim c() As Byte = ClockBytes(t)
        r(0) = CByte(code)
        r(2) = c(4) : r(3) = c(5) : r(4) = c(6)
        r(5) = c(2) : r(6) = c(1) : r(7) = c(0)
        r(8) = CByte(a And 255) : r(9) = CByte(a >> 8)
        r(10) = CByte(b And 255) : r(11) = CByte(b >> 8)
        r(12) = CByte(Units)
        WriteSysLog(r)
    End Sub

    Sub ClearSysLog()
        For i As Integer = SysLogBase To SysLogBase + 16 * SysLogMax - 1
            Flash(i) = 255
        Next
        SysLogCount = 0
        SysLogNext = 0
        AddSysLog(18, 0)
    End Sub
#End Region

#Region "Recording events"
    Sub PutLE(ByVal b() As Byte, ByVal at As Integer, ByVal v As Integer)
        b(at) = CByte(v And 255) : b(at + 1) = CByte((v >> 8) And 255)
    End Sub

    Sub PutBE(ByVal b As IList(Of Byte), ByVal at As Integer, ByVal v As Integer)
        b(at) = CByte((v >> 8) And 255) : b(at + 1) = CByte(v And 255)
    End Sub

    Sub AddBE(ByVal l As List(Of Byte), ByVal v As Integer)
        l.Add(CByte((v >> 8) And 255)) : l.Add(CByte(v And 255))
    End Sub

    Sub PutAddr(ByVal b As IList(Of Byte), ByVal at As Integer, ByVal addr As Integer)
        b(at) = CByte(addr And 255) : b(at + 1) = CByte((addr >> 8) And 255)
        b(at + 2) = CByte((addr >> 16) And 255) : b(at + 3) = 0
    End Sub

    ' The 256-byte header of a new event; the caller fills peaks, VDV and hour-block fields.
    Function NewHeader(ByVal number As Integer, ByVal type As Integer, ByVal startT As DateTime, ByVal endT As DateTime, ByVal place As String, ByVal gps As Boolean) As Byte()
        Dim h(255) As Byte
        PutLE(h, 2, number) : PutLE(h, 4, Serial)
        h(6) = CByte(type)
        PutLE(h, 8, TriggerA)
        h(10) = CByte(CalDueMonth) : h(11) = CByte(CalDueYear)
        h(12) = CByte(Units)
        h(13) = CByte(Interval)
        h(14) = 1
        Dim c() As Byte = ClockBytes(startT)
        h(16) = c(4) : h(17) = c(5) : h(18) = c(6) : h(19) = c(2) : h(20) = c(1) : h(21) = c(0)
        c = ClockBytes(endT)
        h(36) = c(4) : h(37) = c(5) : h(38) = c(6) : h(39) = c(2) : h(40) = c(1) : h(41) = c(0)
        For i As Integer = 28 To 31
            h(i) = 255
        Next
        For i As Integer = 0 To 15
            h(64 + i) = If(place = "", 255, CByte(AscW(Left(place & Space(16), 16)(i)) And 255))
        Next
        h(82) = CByte(Firmware \ 10) : h(83) = CByte(Firmware Mod 10)
        Dim g() As Byte = GpsBytes(startT, 64)
        If Not gps Then g(0) = 255
        For i As Integer = 0 To 63
            h(192 + i) = If(gps, g(i), CByte(255))
        Next
        Return h
    End Function

    ' Header fields of one channel's three axes: PPV, frequency word, acceleration, displacement.
    Sub PutAxes(ByVal h() As Byte, ByVal at As Integer, ByVal ppv() As Integer, ByVal hz() As Double)
        For ax As Integer = 0 To 2
            Dim v As Double = ppv(ax) * 0.025                       ' mm/s
            PutBE(h, at + 8 * ax, ppv(ax))
            PutBE(h, at + 8 * ax + 2, CInt(500 / hz(ax)))
            PutBE(h, at + 8 * ax + 4, CInt(v * 2 * Math.PI * hz(ax) / 9806.65 / 0.0025))
            PutBE(h, at + 8 * ax + 6, CInt(v / (2 * Math.PI * hz(ax)) / 0.00625))
        Next
    End Sub

    ' Stores an event (header + data) at the next free 1024-byte block and writes its index row.
    Sub StoreEvent(ByVal ev As List(Of Byte), ByVal addr As Integer, ByVal peaksA() As Integer, ByVal peaksB() As Integer, ByVal aop As Integer)
        Dim blocks As Integer = (ev.Count + 255) \ 256
        PutLE(ev, 32, blocks)
        For i As Integer = 0 To ev.Count - 1
            Flash(addr + i) = ev(i)
        Next
        Dim number As Integer = ev(2) + 256 * ev(3)
        Dim row(63) As Byte
        PutAddr(row, 0, addr)
        row(4) = ev(6)
        row(5) = Sum(row, 5)
        row(6) = 1 : row(7) = 0
        PutLE(row, 8, blocks)
        For i As Integer = 0 To 5
            row(10 + i) = ev(16 + i)
        Next
        row(16) = ev(12)
        For ax As Integer = 0 To 2
            PutLE(row, 18 + 2 * ax, peaksA(ax))
            PutLE(row, 24 + 2 * ax, peaksB(ax))
        Next
        PutLE(row, 30, aop)
        For i As Integer = 0 To 15
            row(48 + i) = ev(64 + i)
        Next
        Array.Copy(row, 0, Flash, number * 64, 64)
        If FirstEvent = 0 Then FirstEvent = number
        LastEvent = number
        NextFree = ((addr + blocks * 256 + 1023) \ 1024) * 1024
    End Sub

    Sub PutLE(ByVal l As List(Of Byte), ByVal at As Integer, ByVal v As Integer)
        l(at) = CByte(v And 255) : l(at + 1) = CByte((v >> 8) And 255)
    End Sub

    ' A decaying sine burst: amplitude in counts, starting at t0 seconds.
    Function Burst(ByVal t As Double, ByVal t0 As Double, ByVal amp As Double, ByVal hz As Double, ByVal decay As Double) As Integer
        If t < t0 Then Return CInt(amp * 0.02 * Math.Sin(2 * Math.PI * 50 * t))
        Return CInt(amp * Math.Exp(-(t - t0) / decay) * Math.Sin(2 * Math.PI * hz * (t - t0)))
    End Function

    ' Waveform event (&H10 with &H04 air overpressure, or &H90 two channels): 1000 records a second.
    Sub RecordWaveform(ByVal type As Integer, ByVal startT As DateTime, ByVal place As String, ByVal gps As Boolean, ByVal records As Integer)
        Dim number As Integer = LastEvent + 1
        Dim addr As Integer = NextFree
        Dim twoCh As Boolean = (type And &HF0) = &H90
        Dim hz() As Double = {12.5, 20, 8}, hzB() As Double = {25, 15.6, 10}
        Dim amp() As Double = {320, 410, 260}, ampB() As Double = {150, 120, 180}
        Dim h() As Byte = NewHeader(number, type, startT, startT.AddSeconds(records / 1000.0), place, gps)
        Dim ev As New List(Of Byte)(h)
        Dim pA(2), pB(2), aop As Integer
        For k As Integer = 0 To records - 1
            Dim t As Double = k / 1000.0
            For ax As Integer = 0 To 2
                Dim v As Integer = Burst(t, 0.1 + 0.01 * ax, amp(ax), hz(ax), 0.35)
                pA(ax) = Math.Max(pA(ax), Math.Abs(v))
                AddBE(ev, v)
            Next
            If twoCh Then
                For ax As Integer = 0 To 2
                    Dim v As Integer = Burst(t, 0.18 + 0.01 * ax, ampB(ax), hzB(ax), 0.25)
                    pB(ax) = Math.Max(pB(ax), Math.Abs(v))
                    AddBE(ev, v)
                Next
            End If
            If (type And &H4) <> 0 Then
                Dim p As Integer = Burst(t, 0.3, 900, 6, 0.2)
                aop = Math.Max(aop, Math.Abs(p))
                AddBE(ev, p)
            End If
        Next
        PutAxes(h, 128, pA, hz)
        If twoCh Then PutAxes(h, 152, pB, hzB)
        If (type And &H4) <> 0 Then PutLE(h, 46, aop)
        For i As Integer = 0 To 255
            ev(i) = h(i)
        Next
        StoreEvent(ev, addr, pA, pB, aop)
        AddAlarm(33, startT, pA.Max(), pB.Max())
    End Sub

    ' Hourly event: &H30 continuous, &H20 / &HA0 contour (interval peaks), &H40 VDV (30 s records).
    ' startT and endT on the same day; endT's minutes:seconds at least one interval past the hour.
    Sub RecordHourly(ByVal type As Integer, ByVal startT As DateTime, ByVal endT As DateTime, ByVal place As String, ByVal gps As Boolean)
        Dim number As Integer = LastEvent + 1
        Dim addr As Integer = NextFree
        Dim vdv As Boolean = (type And &HF0) = &H40
        Dim twoCh As Boolean = (type And &HF0) = &HA0
        Dim stepS As Integer = If(vdv, 30, Interval)
        Dim h() As Byte = NewHeader(number, type, startT, endT, place, gps)
        If vdv Then h(12) = CByte((Units And &HF0) Or 8)  ' channel A's unit: VDV in m/s^1.75
        Dim ev As New List(Of Byte)(h)
        Dim pA(2), pB(2) As Integer
        Dim vdv4(2), hour4(2) As Double
        Dim hourMaxA, hourMaxB As Integer
        Dim hourMaxAt, hourMaxBt As DateTime
        Dim lastBlock As Integer = 28                   ' where the next block's address goes
        Dim t As DateTime = startT
        Do While t < endT
            Dim s As Double = (t - startT).TotalSeconds
            For ch As Integer = 0 To If(twoCh, 1, 0)
                For ax As Integer = 0 To 2
                    ' Piling strikes every 20 minutes, fading in and out, on a low background.
                    Dim v As Integer = CInt(12 + 4 * ax + 180 * Math.Exp(-((s Mod 1200) - 300 - 40 * ax) ^ 2 / 20000.0) * (1 - 0.4 * ch))
                    If vdv Then v = CInt(40 + 8 * ax + 90 * Math.Abs(Math.Sin(s / 900.0 + ax)))
                    AddBE(ev, v)
                    If vdv Then
                        vdv4(ax) += CDbl(v) ^ 4 : hour4(ax) += CDbl(v) ^ 4
                    ElseIf ch = 0 Then
                        pA(ax) = Math.Max(pA(ax), v)
                        If v > hourMaxA Then hourMaxA = v : hourMaxAt = t
                    Else
                        pB(ax) = Math.Max(pB(ax), v)
                        If v > hourMaxB Then hourMaxB = v : hourMaxBt = t
                    End If
                Next
            Next
            t = t.AddSeconds(stepS)
            If t.Minute = 0 AndAlso t.Second = 0 OrElse t >= endT Then
                ' End of an hour: its block, chained from the previous one.
                Dim at As Integer = ev.Count
                For i As Integer = 0 To 31
                    ev.Add(0)
                Next
                ev(at) = &H80 : ev(at + 1) = 1
                For i As Integer = 28 To 31
                    ev(at + i) = 255
                Next
                PutAddr(ev, lastBlock, addr + at)
                lastBlock = at + 28
                Dim hourT As DateTime = t.AddSeconds(-stepS)
                If vdv Then
                    For ax As Integer = 0 To 2
                        PutLE(ev, at + 8 + 2 * ax, CInt(hour4(ax) ^ 0.25))
                        hour4(ax) = 0
                    Next
                    ev(at + 14) = Bcd(t.Hour) : ev(at + 15) = Bcd(t.Minute)
                    Dim c() As Byte = ClockBytes(hourT)
                    ev(at + 21) = c(4) : ev(at + 22) = c(5) : ev(at + 23) = c(6)
                Else
                    ' The single-channel &H30 keeps its maximum in the B place (16-23).
                    Dim aPlace As Integer = If((type And &HF0) = &H30, 16, 8)
                    PutMax(ev, at + aPlace, hourMaxA, hourMaxAt)
                    If twoCh Then PutMax(ev, at + 16, hourMaxB, hourMaxBt)
                    hourMaxA = 0 : hourMaxB = 0
                End If
            End If
        Loop
        If vdv Then
            Dim hours As Double = (endT - startT).TotalHours
            For ax As Integer = 0 To 2
                Dim evv As Double = vdv4(ax) ^ 0.25
                PutLE(h, 50 + 2 * ax, CInt(evv))
                PutLE(h, 44 + 2 * ax, CInt(evv * (16 / hours) ^ 0.25))
                pA(ax) = CInt(evv)
            Next
        Else
            PutAxes(h, If((type And &HF0) = &H30, 152, 128), pA, {8, 10, 12})
            If twoCh Then PutAxes(h, 152, pB, {8, 10, 12})
        End If
        h(13) = CByte(stepS)
        For i As Integer = 0 To 255
            If i < 28 OrElse i > 31 Then ev(i) = h(i)      ' 28-31 already hold the first block's address
        Next
        PutAddr(ev, 24, addr)
        ' A continuous B event keeps its peaks in the B columns of its index row.
        If (type And &HF0) = &H30 Then
            StoreEvent(ev, addr, {0, 0, 0}, pA, 0)
        Else
            StoreEvent(ev, addr, pA, pB, 0)
        End If
    End Sub

    Sub PutMax(ByVal ev As List(Of Byte), ByVal at As Integer, ByVal v As Integer, ByVal t As DateTime)
        Dim c() As Byte = ClockBytes(t)
        ev(at) = CByte((v >> 8) And 255) : ev(at + 1) = CByte(v And 255)
        ev(at + 2) = c(0) : ev(at + 3) = c(1) : ev(at + 4) = c(2)
        ev(at + 5) = c(4) : ev(at + 6) = c(5) : ev(at + 7) = c(6)
    End Sub

    ' The events the stand-in holds at start, one for each layout the program reads.
    Sub RecordStartEvents()
        Dim d As DateTime = ClockNow().Date.AddDays(-6)
        RecordWaveform(&H15, d.AddHours(9.25), "", False, 2048)                                    ' 1: trigger A + air overpressure
        RecordWaveform(&H93, d.AddDays(1).AddHours(14.5), "North Gate", True, 1536)                 ' 2: trigger A and B, GPS
        RecordHourly(&H32, d.AddDays(2).AddHours(10 + 1 / 3.0), d.AddDays(2).AddHours(12 + 1 / 6.0), "Pile Rig 2", False)   ' 3: continuous B
        RecordHourly(&H21, d.AddDays(3).AddHours(10 + 1 / 3.0), d.AddDays(3).AddHours(12 + 1 / 6.0), "Quarry Face", False)  ' 4: contour A
        RecordHourly(&HA3, d.AddDays(4).AddHours(10 + 1 / 3.0), d.AddDays(4).AddHours(12 + 1 / 6.0), "Bridge Pier", True)   ' 5: contour A and B, GPS
        RecordHourly(&H41, d.AddDays(5).AddHours(10 + 1 / 3.0), d.AddDays(5).AddHours(12 + 1 / 6.0), "Rail Cutting", False) ' 6: VDV
    End Sub

    ' "badrows" (index row rules of logindex): rows 7-10 as the header comment lists them.
    Sub AddBadRows()
        For n As Integer = 7 To 10
            Array.Copy(Flash, 6 * 64, Flash, n * 64, 64)
        Next
        Flash(7 * 64 + 5) = CByte((Flash(7 * 64 + 5) + 1) Mod 256)
        Flash(8 * 64 + 8) = 255 : Flash(8 * 64 + 9) = 255
        Flash(9 * 64 + 6) = 0
        LastEvent = 10
    End Sub

    ' "erased": events 7-32 of 16 records each, then the index rows of events 1-16 erased.
    Sub AddErasedRows()
        For n As Integer = 7 To 32
            RecordWaveform(&H15, ClockNow().AddMinutes(n - 40), "", False, 16)
        Next
        For i As Integer = 64 To 17 * 64 - 1
            Flash(i) = 255
        Next
        FirstEvent = 17
    End Sub
#End Region
End Module
