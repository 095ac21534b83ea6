' Connects to a remote logger over TCP and exchanges request and reply bytes with it. The connect
' routines open a TcpClient and send "i". They wait for a reply of at least 41 characters that
' contains a fixed marker text. When they find it, they store LoggerID, set CommPortNumber to
' "TCP" and update the LogTCPConnect form and the parent form's status bar. The exchange routines
' write a request from Outbyte and poll the stream until insize bytes have arrived in the shared
' Inbytes, counted in Incount. All routines share one client, one late-bound Stream, and one
' Timer1 whose Elapsed handler sets exitloop; a connect routine must run before any exchange, and
' a reconnect mid-exchange replaces Timer1 and exitloop under the caller.
Imports System.IO
Imports System.IO.Ports
Imports System.Diagnostics.Process
Imports System.Threading
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Timers
Imports System.Net.Sockets
Imports System.Windows.Forms

Module TCPUtil
    ''' <summary>
    ''' The one shared connection; each connect routine closes the old one and assigns a new
    ''' TcpClient.
    ''' </summary>
    Public client As TcpClient
    ''' <summary>
    ''' Holds the NetworkStream from client.GetStream. It is declared As Object, so members such as
    ''' DataAvailable, read and ReadTimeout are resolved at run time.
    ''' </summary>
    Dim Stream As Object
    ''' <summary>
    ''' exitloop is the shared timeout flag. OnTimedEvent sets it to 1 on a thread-pool thread while
    ''' the poll loops read it. Every routine here resets and reuses it, including TCPStreamClear,
    ''' so a nested call changes the caller's flag. TCPCommssave, TCPComms165 and TCPComms163 set it
    ''' to 2 when they are done with a reply.
    ''' </summary>
    Dim exitloop As Integer
    Dim exit2 As Integer
    ''' <summary>
    ''' Shared poll timer. The connect and exchange routines each assign a new one, and
    ''' TCPStreamClear reuses whichever is current, so it must already exist when that is called.
    ''' </summary>
    Dim Timer1 As Timers.Timer
    Dim Timer2 As Timers.Timer

    ''' <summary>
    ''' Reconnects with the saved TCPipaddress and TCPPort through TCPConnect, after resetting the
    ''' form's timeout. An empty address or a zero port shows a warning and returns without touching
    ''' the link, so a caller that tests client.Connected afterwards still sees the old state.
    ''' </summary>
    Sub TCPReConnect()
        If TCPipaddress = "" Or TCPPort = 0 Then
            MsgBox("Connection Settings not valid", MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            Exit Sub
        End If
        LogTCPConnect.ResetTimeout()
        TCPConnect(TCPipaddress, TCPPort, "i")
    End Sub

    ''' <summary>
    ''' Closes the stream and client only while connected, then clears CommPortNumber and the parent
    ''' status bar and pauses one second. The LogTCPConnect form is closed in every case.
    ''' </summary>
    Sub TCPClose()
        If client Is Nothing = False AndAlso client.Connected Then
            LogTCPConnect.Label1.Text = "Closing TCP Connection"
            LogTCPConnect.Label1.Update()
            Stream.Close()
            client.Close()
            CommPortNumber = ""
            vib9000Parent.ToolStripProgressBar1.Value = 0
            vib9000Parent.ToolStripStatusLabel1.Text = ""
            vib9000Parent.ToolStripStatusLabel2.Text = ""
            System.Threading.Thread.Sleep(1000)
        End If
        LogTCPConnect.Close()
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread when Timer1 elapses. Stopping first makes each Start a single
    ''' timeout even when AutoReset is left at True; the poll loops see the flag on their next
    ''' check.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As ElapsedEventArgs)
        Timer1.Stop()
        exitloop = 1
    End Sub
    ''' <summary>
    ''' Same one-shot pattern, for Timer2 and exit2.
    ''' </summary>
    Private Sub OnTimedEvent2(ByVal source As Object, ByVal e As ElapsedEventArgs)
        Timer2.Stop()
        exit2 = 1
    End Sub
    ''' <summary>
    ''' Opens a fresh TcpClient to Server and Port and identifies the logger. After connecting it
    ''' waits a second, sends one "i" as a wakeup and waits another second. It then makes up to four
    ''' attempts, each sending "i", collecting the reply and looking for the marker. Connect errors
    ''' show a message by SocketError code and close both the form and the client.
    ''' </summary>
    Sub TCPConnect(ByVal Server As String, ByVal Port As Integer, ByVal message As String)
        LogTCPConnect.Show()
        If testmode = 1 Then
            LogTCPConnect.status.Visible = True
        End If
        If KeyMode = 3 Then
            LogTCPConnect.status.Visible = True
        End If
        LogTCPConnect.status.Visible = True

        Try
            ' Closes an earlier session before a new TcpClient replaces it; the old Stream is not
            ' closed separately here.
            If client Is Nothing = False Then
                LogTCPConnect.Label1.Text = "Resetting previous TCP session"
                client.Close()
            End If
            vib9000Parent.ToolStripProgressBar1.Value = 0
            vib9000Parent.ToolStripStatusLabel1.Text = ""
            vib9000Parent.ToolStripStatusLabel2.Text = ""
            Cursor.Current = Cursors.WaitCursor
            LogTCPConnect.Label1.Text = "TCP started. Connecting to " & Server & " port " & Port
            LogTCPConnect.ProgressBar1.Maximum = 4
            LogTCPConnect.ProgressBar1.Value = 1
            System.Windows.Forms.Application.DoEvents()
            LogTCPConnect.status.Text = "1: TCP connect"
            LogTCPConnect.status.Update()
            client = New TcpClient
            client.Connect(Server, Port)
            LogTCPConnect.Label1.Text = "Connected to " & Server & " port " & Port
            LogTCPConnect.ProgressBar1.Value = 2
            LogTCPConnect.Update()
            ' Together with the sleep after the wakeup, two seconds pass between connecting and
            ' the first ID request.
            Threading.Thread.Sleep(1000)
            Stream = client.GetStream
            LogTCPConnect.status.Text = "10: TCP send"
            LogTCPConnect.status.Update()
            ' The reply to this wakeup is not read here, so any bytes it brings are still waiting
            ' and become part of the first attempt's reply below.
            If Stream.CanWrite Then
                Dim Outbytes As [Byte]() = System.Text.Encoding.ASCII.GetBytes("i")
                Stream.Write(Outbytes, 0, Outbytes.Length)
            Else
                MsgBox("You cannot write data to this stream.")
                client.Close()
                Stream.Close()
                Exit Sub
            End If
            LogTCPConnect.status.Text = "12: Sent wakeup"
            LogTCPConnect.status.Update()
            Thread.Sleep(1000)
            Dim resultstr As String = ""
            Dim starts As Integer
            Dim nTcpConnect As Integer = 0

            ' 5 s is the wait for the first reply byte; once bytes arrive the interval drops to 1
            ' s, so a reply ends after one quiet second.
            Timer1 = New System.Timers.Timer(5000)
            AddHandler Timer1.Elapsed, AddressOf OnTimedEvent
            ' nTcpConnect counts failed attempts; success leaves through Exit Do, so at most four
            ' replies are read.
            Do
                If Stream.CanWrite Then
                    Dim Outbytes As [Byte]() = System.Text.Encoding.ASCII.GetBytes("i")
                    Stream.Write(Outbytes, 0, Outbytes.Length)
                Else
                    MsgBox("You cannot write data to this stream.")
                    client.Close()
                    Stream.Close()
                    Exit Sub
                End If
                LogTCPConnect.status.Text = "20: Sent ID request"
                LogTCPConnect.status.Update()
                ' Resetting the flag and text for each attempt means each attempt judges only what
                ' arrives after its own request, plus anything left unread.
                exitloop = 0
                resultstr = ""
                Timer1.Interval = 5000
                Timer1.Start()
                Do
                    If Stream.CanRead Then
                        If Stream.DataAvailable = TriState.True Then
                            ' This local Inbytes, one byte larger than ReceiveBufferSize, shadows
                            ' the shared Inbytes, so identifying the logger leaves the exchange
                            ' buffer alone.
                            Dim Inbytes As [Byte]() = New [Byte](client.ReceiveBufferSize) {}
                            Dim readans As Short = Stream.read(Inbytes, 0, (client.ReceiveBufferSize))
                            For n As Integer = 0 To readans - 1
                                resultstr &= Chr(Inbytes(n))
                            Next n
                            ' Arriving data restarts the timer at 1 s, so the reply is taken as
                            ' finished one second after its last chunk.
                            Timer1.Stop()
                            Timer1.Interval = 1000
                            Timer1.Start()
                        End If
                        Thread.Sleep(100)
                    Else
                        MsgBox("You cannot read data from this stream.")
                        client.Close()
                        Stream.Close()
                        Exit Sub
                    End If
                    ' Reaching 41 characters ends the read without waiting for the timer; only the
                    ' first 39 are kept as LoggerID.
                    If resultstr.Length >= 41 Then
                        exitloop = 1
                    End If
                Loop Until exitloop = 1
                Timer1.Stop()
                LogTCPConnect.status.Text = "14: Read loop exit"
                LogTCPConnect.status.Update()
                LogTCPConnect.Label2.Text = resultstr
                LogTCPConnect.Label2.Update()
                ' InStr with CompareMethod.Text finds the marker in any letter case anywhere in
                ' the reply, and returns 0 when it is absent.
                starts = InStr(resultstr, "Alrivia", CompareMethod.Text)
                If starts > 0 Then
                    ' Example: with a 41-character reply, LoggerID is characters 1 to 39. The
                    ' status bar shows characters 1 to 16, then "S/N" and Mid(LoggerID, 17, 39 -
                    ' 17), which is characters 17 to 38.
                    LoggerID = Mid(resultstr, 1, 39)
                    vib9000Parent.ToolStripStatusLabel1.Text = "Connected: TCP (" + Server + ") " + Mid(LoggerID, 1, 16) + " S/N " + Mid(LoggerID, 17, Len(LoggerID) - 17)
                    LogTCPConnect.Label1.Text = "Connected to V9000 serial number: " & Mid(LoggerID, 17, Len(LoggerID) - 17)
                    LogTCPConnect.ProgressBar1.Value = 4
                    LogTCPConnect.ProgressBar1.Update()
                    System.Windows.Forms.Application.DoEvents()
                    CommPortNumber = "TCP"
                    Exit Do
                Else
                    ' Failures 1 to 3 show a retry message and pause 2 s; the fourth closes the
                    ' client and meets the Loop Until test.
                    nTcpConnect = nTcpConnect + 1
                    If nTcpConnect = 4 Then
                        If client Is Nothing = False Then
                            LogTCPConnect.status.Text = "100: TCP close"
                            LogTCPConnect.status.Update()
                            client.Close()
                        End If
                    Else
                        LogTCPConnect.Label1.Text = "Attempt " & nTcpConnect & " to connect to logger failed. Retry"
                        LogTCPConnect.Label1.Update()
                        Threading.Thread.Sleep(2000)
                    End If
                End If
            Loop Until nTcpConnect = 4
            ' Reached after success and after four failures alike, so Label3 and Button1 are shown
            ' either way.
            LogTCPConnect.Label2.Text = ""
            LogTCPConnect.Label3.Visible = True
            LogTCPConnect.Button1.Visible = True
        Catch e As ArgumentNullException
            MsgBox("ArgumentNullException: " & e.Message)
        Catch e As SocketException
            ' TimedOut gets its own message; any other socket error shows its numeric code before
            ' the text.
            If e.SocketErrorCode = SocketError.TimedOut Then
                MsgBox("Error 10060 : Unable to connect to remote site on IP: " & Server & " Port: " & Port, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            Else
                MsgBox(CStr(e.SocketErrorCode) + "Socket Error: " + e.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            End If
            LogTCPConnect.Close()
            If client Is Nothing = False Then
                LogTCPConnect.status.Text = "100: TCP close"
                LogTCPConnect.status.Update()
                client.Close()
            End If
        Catch ex As Exception
            MsgBox("tcpcomms error: " & ex.Message)
            LogTCPConnect.Close()
            If client Is Nothing = False Then
                LogTCPConnect.status.Text = "100: TCP close"
                LogTCPConnect.status.Update()
                client.Close()
            End If
        End Try
        LogTCPConnect.status.Text = ""
        LogTCPConnect.status.Update()
    End Sub
    ''' <summary>
    ''' Sends Outcount bytes of Outbyte and reads until insize bytes are in the shared Inbytes,
    ''' counted in Incount. Each pass drains stale input for 100 ms, writes, then polls every 100 ms
    ''' under an 8 s timer that restarts whenever bytes arrive. A pass that falls short clears
    ''' Inbytes and tries again. After three such passes it drains for 8 s and returns.
    ''' </summary>
    Sub TCPComms(ByVal Outbyte As Object, ByVal Outcount As Object, ByVal insize As Object)
        Dim nTimeout As Integer = 0
        Dim instream2 As Integer

        LogTCPConnect.ResetTimeout()
        ' The whole exchange is skipped when Stream cannot be written, leaving Incount and Inbytes
        ' as they were.
        If Stream.CanWrite Then
            nTimeout = 0
            Timer1 = New System.Timers.Timer()
            AddHandler Timer1.Elapsed, AddressOf OnTimedEvent
            Do
                Try
                    LogTCPConnect.Show()
                    LogTCPConnect.Label2.Text = "0 of " & (insize) & " bytes"
                    LogTCPConnect.Label2.Update()
                    ' Bytes still waiting from an earlier exchange are discarded first, so they
                    ' are not counted as part of this reply.
                    Call TCPStreamClear(100)
                    If Stream.CanWrite Then
                        ' Writes Outcount bytes starting at Outbyte(1); element 0 is not sent, so
                        ' the message must start at index 1.
                        Stream.Write(Outbyte, 1, Outcount)
                    Else
                        MsgBox("TCP socket - cannot write to stream.")
                        client.Close()
                        Stream.Close()
                        Exit Do
                    End If
                    instream2 = 0
                    ' Set again because TCPStreamClear leaves exitloop at 1 and the timer at its
                    ' own interval.
                    exitloop = 0
                    Incount = 0
                    Timer1.Interval = 8000
                    Timer1.Start()
                    ' Each poll can also end on a timeout, an empty address or zero port, or a
                    ' stream that is no longer readable.
                    While Incount < insize
                        If Stream.CanRead Then
                            System.Windows.Forms.Application.DoEvents()
                            System.Threading.Thread.Sleep(100)
                            If Stream.DataAvailable = TriState.True Then
                                ' Reads into the shared Inbytes at offset Incount, limited to the
                                ' room left in the array. A read can take Incount past insize;
                                ' that excess is clipped below.
                                instream2 = (client.GetStream.Read(Inbytes, Incount, Inbytes.Length - Incount))
                                Incount = Incount + instream2
                                LogTCPConnect.Label2.Text = (CStr(Incount) + " of " & (insize) & " bytes")
                                LogTCPConnect.Label2.Update()
                                If Incount >= insize Then
                                    Exit While
                                End If
                                ' Only a read that returned bytes restarts the 8 s timer and the
                                ' form's own timeout.
                                If instream2 > 0 Then
                                    Timer1.Stop()
                                    Timer1.Interval = 8000
                                    Timer1.Start()
                                    LogTCPConnect.ResetTimeout()
                                End If
                            End If
                        Else
                            MsgBox("TCP socket - Disconnected", MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Communication")
                            exitloop = 0
                            Exit While
                        End If
                        If exitloop = 1 Then
                            Exit While
                        End If
                        If TCPipaddress = "" Or TCPPort = 0 Then
                            Exit While
                        End If
                    End While
                    Timer1.Stop()
                    ' A full reply ends the exchange. Any pass that is still short goes on to the
                    ' retry code below.
                    If Incount >= insize Then
                        If Incount > insize Then
                            Incount = insize
                        End If
                        ' Example: insize 100 and reads totalling 120 give Incount 100, and
                        ' Inbytes keeps indices 0 to 100, which is 101 elements, since ReDim takes
                        ' the upper bound.
                        ReDim Preserve Inbytes(Incount)
                        Exit Do
                    End If
                    If TCPipaddress = "" Or TCPPort = 0 Then
                        Exit Do
                    End If
                    ' Without Preserve this zeroes Inbytes and sizes it to insize + 401 elements
                    ' for the next pass.
                    ReDim Inbytes(400 + insize)
                    If exitloop = 1 Then
                        If Stream.CanWrite Then
                            Dim Outbytes As [Byte]() = System.Text.Encoding.ASCII.GetBytes("")
                            Stream.Write(Outbytes, 0, Outbytes.Length)
                        End If
                    End If

                Catch ex As Exception
                    ' An exception during a timed-out pass reconnects and still counts as a pass.
                    ' Any other exception shows its message and ends the exchange.
                    If TCPipaddress = "" Or TCPPort = 0 Then
                        Exit Do
                    End If
                    If exitloop = 1 Then
                        Call TCPReConnect()
                    Else
                        MsgBox("tcpcomms error: " & ex.Message)
                        Exit Do
                    End If
                End Try
                Timer1.Stop()
                ' Counts passes that did not fill insize; on the third the stream is drained for 8
                ' s and the loop ends.
                nTimeout = nTimeout + 1
                If nTimeout = 3 Then
                    Call TCPStreamClear(8000)
                    Exit Do
                End If
            Loop

            ' Shows the final count briefly, then clears the label.
            LogTCPConnect.Label2.Text = (CStr(Incount) + " of " & (insize) & " bytes")
            LogTCPConnect.Label2.Update()
            System.Windows.Forms.Application.DoEvents()
            LogTCPConnect.Label2.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Sends Outcount bytes from Outbyte(1) and copies the reply byte by byte into the shared
    ''' Inbytes, with a character copy in resultstr. It drains stale input for 1 s before sending
    ''' and again at the end. It allows 10 s for the first bytes and 15 s after each chunk. A full
    ''' reply leaves exitloop at 2 and a timeout leaves 1, and either ends the outer loop.
    ''' </summary>
    Sub TCPCommssave(ByVal Outbyte As Object, ByVal Outcount As Object, ByVal insize As Object)
        Dim resultstr As String
        Dim ntimeout As Integer = 0
        Dim readbuf As [Byte]()
        Do
            Timer1 = New System.Timers.Timer()
            AddHandler Timer1.Elapsed, AddressOf OnTimedEvent
            Try
                LogTCPConnect.Show()
                LogTCPConnect.Label2.Text = "0 of " & (insize) & " bytes"
                LogTCPConnect.Label2.Update()
                System.Windows.Forms.Application.DoEvents()

                ' With the client disconnected the whole body is skipped, and the outer loop's
                ' exit then depends on the value exitloop already had.
                If client.Connected Then
                    Call TCPStreamClear(1000)
                    ' ReadTimeout of 5 s bounds a single Read call, separately from the poll
                    ' timer.
                    Stream.ReadTimeout = 5000
                    If Stream.CanWrite Then
                        Stream.Write(Outbyte, 1, Outcount)
                    Else
                        MsgBox("TCP socket - cannot write to stream.")
                        client.Close()
                        Stream.Close()
                    End If
                    resultstr = ""
                    ' Scratch buffer for one read; its bytes are copied into Inbytes one at a
                    ' time.
                    readbuf = New [Byte](client.ReceiveBufferSize) {}
                    exitloop = 0
                    Incount = 0
                    ' 10 s for the first bytes; after each chunk the wait becomes 15 s.
                    Timer1.Interval = 10000
                    Timer1.Start()

                    Do
                        If Stream.CanRead Then
                            If Stream.DataAvailable = TriState.True Then
                                Dim readans As Short = Stream.read(readbuf, 0, (client.ReceiveBufferSize))
                                For n As Integer = 0 To readans - 1
                                    resultstr &= Chr(readbuf(n))
                                    ' Each byte goes to Inbytes(Incount), so Inbytes needs room
                                    ' for up to insize + 200 bytes. An index past its end throws
                                    ' and lands in the Catch with exitloop at 0.
                                    Inbytes(Incount) = readbuf(n)
                                    Incount = Incount + 1
                                    ' Reaching insize + 200 drops the rest of this read, and also
                                    ' means Incount >= insize, so with a positive insize the reply
                                    ' is complete.
                                    If Incount >= (insize + 200) Then
                                        Exit For
                                    End If
                                Next n
                                ' The progress label stops at insize even when extra bytes
                                ' arrived.
                                If Incount <= insize Then
                                    LogTCPConnect.Label2.Text = (CStr(Incount) + " of " & (insize) & " bytes")
                                    LogTCPConnect.Label2.Update()
                                End If
                                Timer1.Stop()
                                ' With insize 0 or less the reply is never complete, so only the
                                ' timer ends the read.
                                If insize > 0 Then
                                    If Incount >= insize Then
                                        exitloop = 2 ' the whole reply: the outer loop ends too
                                        Exit Do
                                    End If
                                End If
                                Timer1.Interval = 15000
                                Timer1.Start()
                            End If
                            System.Windows.Forms.Application.DoEvents()
                            System.Threading.Thread.Sleep(100)
                        Else
                            MsgBox("TCP socket - cannot write to stream.")
                            client.Close()
                            Stream.Close()
                        End If
                    Loop Until exitloop = 1
                    ' exitloop is 1 here only after a timeout, because a full reply left the loop
                    ' with 2.
                    If exitloop = 1 Then
                        If Stream.CanWrite Then
                            Dim Outbytes As [Byte]() = System.Text.Encoding.ASCII.GetBytes("")
                            Stream.Write(Outbytes, 0, Outbytes.Length)
                        End If
                    End If

                End If

            Catch ex As Exception
                ' An exception after a timeout reconnects, at most three times. TCPReConnect
                ' leaves exitloop set, so the Loop Until test then ends the loop unless the value
                ' is 0. Any other exception shows its message and, with exitloop at 0, repeats the
                ' exchange.
                If exitloop = 1 Then
                    ntimeout = ntimeout + 1
                    If ntimeout = 3 Then
                        Exit Do
                    End If
                    Call TCPReConnect()
                Else
                    MsgBox("tcpcomms timeout: " & ex.Message)
                End If

            End Try
            ' Any nonzero flag ends the outer loop, whether 2 from a full reply, 1 from a timeout,
            ' or whatever TCPReConnect left.
            Timer1.Stop()
        Loop Until exitloop <> 0
        ' Example: insize 100 and 150 bytes stored give Incount 100, and Inbytes keeps indices 0
        ' to 100.
        If Incount > insize Then
            Incount = insize
        End If
        ReDim Preserve Inbytes(Incount)

        LogTCPConnect.Label2.Text = (CStr(Incount) + " of " & (insize) & " bytes")
        LogTCPConnect.Label2.Update()
        System.Windows.Forms.Application.DoEvents()
        ' A final 1 s drain discards anything that arrived after the reply, and leaves exitloop at
        ' 1.
        Call TCPStreamClear(1000)
        LogTCPConnect.Label2.Text = ""
    End Sub

    ''' <summary>
    ''' Variant of TCPConnect that reads the identification reply into one buffer, with a 2 s
    ''' ReadTimeout. Each attempt sends "i", waits up to 5 s for the first byte, then reads until at
    ''' least 41 bytes are in. Finding the marker sets ntcpConnect to 4 to end the loop; otherwise
    ''' up to four attempts run, and the client is not closed after the last. Errors show a message
    ''' and close the form but leave client as it is.
    ''' </summary>
    Sub TCPConnect165(ByVal Server As String, ByVal Port As Integer, ByVal message As String)
        Try
            If client Is Nothing = False Then
                client.Close()
                LogTCPConnect.Label1.Text = "Resetting previous TCP session"
            End If
            vib9000Parent.ToolStripProgressBar1.Value = 0
            vib9000Parent.ToolStripStatusLabel1.Text = ""
            vib9000Parent.ToolStripStatusLabel2.Text = ""
            LogTCPConnect.Show()
            LogTCPConnect.Label1.Text = "TCP started. Connecting to " & Server & " port " & Port
            LogTCPConnect.Label2.Text = ""
            LogTCPConnect.ProgressBar1.Maximum = 4
            LogTCPConnect.ProgressBar1.Value = 1
            LogTCPConnect.Update()
            System.Windows.Forms.Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
            client = New TcpClient
            client.Connect(Server, Port)
            LogTCPConnect.Label1.Text = "Connected to " & Server & " port " & Port
            LogTCPConnect.ProgressBar1.Value = 2
            LogTCPConnect.Update()
            Threading.Thread.Sleep(500)
            Stream = client.GetStream
            Stream.ReadTimeout = 2000
            ' Local buffer allocated once for all attempts. It shadows the shared Inbytes, so the
            ' exchange buffer is untouched.
            Dim Inbytes As [Byte]() = New [Byte](client.ReceiveBufferSize) {}
            Dim starts As Integer
            Dim resultstr As String = ""
            Dim ntcpConnect As Integer = 0
            exitloop = 0
            Do
                If Stream.CanWrite Then
                    Dim Outbytes As [Byte]() = System.Text.Encoding.ASCII.GetBytes("i")
                    Stream.Write(Outbytes, 0, Outbytes.Length)
                Else
                    MsgBox("TCP connect - cannot write data to this stream.")
                    client.Close()
                    Stream.Close()
                    Exit Sub
                End If
                Timer1 = New System.Timers.Timer(5000)
                AddHandler Timer1.Elapsed, AddressOf OnTimedEvent
                ' AutoReset False makes the timer fire once per Start, in line with OnTimedEvent's
                ' own Stop.
                Timer1.AutoReset = False
                Timer1.Start()
                ' readans is set back to 0 at the start of each attempt, so each reply fills the
                ' buffer from index 0 over the previous one.
                Dim readans As Short = 0
                Dim read As Integer = 0
                exitloop = 0
                Do
                    If Stream.CanRead Then
                        If Stream.DataAvailable = TriState.True Then
                            ' Once data starts, Read is called until 41 bytes are in. The timer
                            ' only ends the wait for the first byte; a Read that gets nothing for
                            ' two seconds (ReadTimeout) throws, which ends the attempt.
                            While readans < 41
                                read = client.GetStream.Read(Inbytes, readans, Inbytes.Length - readans)
                                readans = readans + read
                                System.Windows.Forms.Application.DoEvents()
                                System.Threading.Thread.Sleep(100)
                                Timer1.Stop()
                                Timer1.Interval = 2000
                                Timer1.Start()
                            End While
                        End If
                    Else
                        MsgBox("TCP Connect - cannot read data from this stream.")
                        client.Close()
                        Stream.Close()
                        Exit Sub
                    End If
                    ' exitloop becomes 1 either from the timer, when no byte came within 5 s, or
                    ' here once 41 bytes are in.
                    If readans >= 41 Then
                        exitloop = 1
                    End If
                Loop Until exitloop = 1
                Timer1.Stop()
                resultstr = ""
                ' Only the first readans bytes become text; readans can exceed 41 when the last
                ' Read brought more.
                For n As Integer = 0 To readans - 1
                    resultstr &= Chr(Inbytes(n))
                Next n
                LogTCPConnect.Label2.Text = resultstr
                LogTCPConnect.Label2.Update()
                starts = InStr(resultstr, "Alrivia", CompareMethod.Text)
                ' Same parsing as TCPConnect: a 39-character LoggerID, with characters 1 to 16 and
                ' 17 to 38 shown.
                If starts > 0 Then
                    LoggerID = Mid(resultstr, 1, 39)
                    vib9000Parent.ToolStripStatusLabel1.Text = "Connected: TCP (" + Server + ") " + Mid(LoggerID, 1, 16) + " S/N " + Mid(LoggerID, 17, Len(LoggerID) - 17)
                    LogTCPConnect.Label1.Text = "Connected to V9000 serial number: " & Mid(LoggerID, 17, Len(LoggerID) - 17)
                    LogTCPConnect.ProgressBar1.Value = 4
                    LogTCPConnect.ProgressBar1.Update()
                    System.Windows.Forms.Application.DoEvents()
                    CommPortNumber = "TCP"
                    ' Setting 4 here marks success and meets the Loop Until test; failures count
                    ' toward the same 4.
                    ntcpConnect = 4
                Else
                    ' Failures pause 2 s and retry; the fourth failure ends the loop with the
                    ' client still open.
                    ntcpConnect = ntcpConnect + 1
                    LogTCPConnect.Label1.Text = "Attempt " & ntcpConnect & " to connect to logger failed. Retry"
                    LogTCPConnect.Label1.Update()
                    Threading.Thread.Sleep(2000)
                End If
            Loop Until ntcpConnect = 4
            Dim resultstr2 As String = ""
            For n As Integer = 1 To Len(resultstr)
                resultstr2 = resultstr2 & " " & Asc(Mid(resultstr, n, 1))
            Next
            LogTCPConnect.Label2.Text = ""
            LogTCPConnect.Label3.Visible = True
            LogTCPConnect.Button1.Visible = True
        Catch e As ArgumentNullException
            MsgBox("ArgumentNullException: " & e.Message)
        Catch e As SocketException
            ' HostUnreachable gets its own message here, as well as TimedOut.
            If e.SocketErrorCode = SocketError.TimedOut Then
                MsgBox("TCP Error 10060 : Unable to connect to remote logger on IP: " & Server & " Port: " & Port, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            ElseIf e.SocketErrorCode = SocketError.HostUnreachable Then
                MsgBox("TCP Error 10065 : Unreachable remote logger on IP: " & Server & " Port: " & Port, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            Else
                MsgBox(CStr(e.SocketErrorCode) + "TCP Socket Error: " + e.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            End If
            LogTCPConnect.Close()
        Catch ex As Exception
            MsgBox("TCP Error : Cannot connect to remote Logger - " & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            LogTCPConnect.Close()
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Reads and discards waiting data until cltimems milliseconds pass with nothing new,
    ''' restarting Timer1 after each read. It clears exitloop on entry, leaves it at 1 and
    ''' reprograms Timer1. This is why the exchange routines set the flag and interval again after
    ''' calling it. Nothing happens when Stream is not readable.
    ''' </summary>
    Sub TCPStreamClear(ByVal cltimems As Object)
        If Stream.CanRead Then
            ' Cleared here so that only this drain's timeout ends the loop.
            exitloop = 0
            Timer1.Stop()
            Timer1.Interval = cltimems
            Timer1.Start()
            LogTCPConnect.Label2.Text = "Checking buffer"
            LogTCPConnect.Label2.Update()
            Do
                If Stream.DataAvailable = TriState.True Then
                    ' Up to 8201 bytes per read, dropped when the block ends; only the count is
                    ' shown.
                    Dim instreamclr(8200) As Byte
                    Dim instream As Integer = 0
                    Dim instreamreadans As Integer = 0
                    instreamreadans = (client.GetStream.Read(instreamclr, 0, instreamclr.Length))
                    LogTCPConnect.Label2.Text = instreamreadans & " cleared"
                    LogTCPConnect.Label2.Update()
                    ' Restarting on each read means the drain lasts until the stream is quiet for
                    ' cltimems, with no upper limit while data keeps arriving.
                    Timer1.Stop()
                    Timer1.Interval = cltimems
                    Timer1.Start()
                End If
                ' Polling every 100 ms with DoEvents keeps the form responsive during the drain.
                System.Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            Loop Until exitloop = 1
            Timer1.Stop()
            LogTCPConnect.Label2.Text = ""
            LogTCPConnect.Label2.Update()
        End If
    End Sub
    ''' <summary>
    ''' Sends Outcount bytes from Outbyte(1) and collects up to insize bytes in the shared Inbytes
    ''' at Incount, without draining stale input first. The timer allows 10 s for the first bytes
    ''' and 15 s after each chunk, and ReadTimeout of 8 s bounds each Read. Afterwards exitloop
    ''' decides the next step: 2 returns what came in, 0 repeats the exchange, and 1 reconnects
    ''' through TCPReConnect. Inbytes is cut to Incount at the end.
    ''' </summary>
    Sub TCPComms165(ByVal Outbyte As Object, ByVal Outcount As Object, ByVal insize As Object)
        Dim nTimeout As Integer = 0
        Dim read As Integer
        Do
            ' Reset at the start of each pass; each pass also gets a new non-repeating timer.
            exitloop = 0
            Timer1 = New System.Timers.Timer()
            AddHandler Timer1.Elapsed, AddressOf OnTimedEvent
            Timer1.AutoReset = False
            Try
                System.Windows.Forms.Application.DoEvents()
                If client.Connected Then
                    LogTCPConnect.Show()
                    LogTCPConnect.Label2.Text = "0 of " & (insize) & " bytes"
                    LogTCPConnect.Label2.Update()
                    Threading.Thread.Sleep(200)
                    ' A Read that blocks past 8 s throws, and the generic Catch then closes the
                    ' link through TCPClose.
                    Stream.ReadTimeout = 8000
                    If Stream.CanWrite Then
                        ' No drain before writing, unlike TCPComms and TCPCommssave; the message
                        ' starts at Outbyte(1).
                        Stream.Write(Outbyte, 1, Outcount)
                    Else
                        MsgBox("TCP socket - cannot write to stream.")
                        client.Close()
                        Stream.Close()
                        Exit Do
                    End If
                    ' 2 ends the exchange with what came in, once the reply is whole or the passes
                    ' run out; the timer's 1 (timeout) and a lost link's 0 go round again.
                    exitloop = 2
                    ' Incount starts at 0 on each pass, so a repeated pass refills Inbytes from
                    ' index 0.
                    Incount = 0
                    Timer1.Stop()
                    Timer1.Interval = 10000
                    Timer1.Start()
                    If Stream.CanRead Then
                        ' 4601 passes of at least 100 ms each cap the wait at roughly 460 s apart
                        ' from the timer; running out of passes leaves exitloop at 2.
                        For nlp = 0 To 46 * 1000 Step 10
                            If Stream.CanRead Then
                                If Stream.DataAvailable = TriState.True Then
                                    ' Read size is limited by the room left in Inbytes after
                                    ' Incount.
                                    read = (client.GetStream.Read(Inbytes, Incount, Inbytes.Length - Incount))
                                    Incount = Incount + read
                                    LogTCPConnect.Label2.Text = (CStr(Incount) + " of " & (insize) & " bytes")
                                    LogTCPConnect.Label2.Update()
                                    If Incount >= insize Then
                                        Exit For
                                    End If
                                    ' Only a nonzero read moves the timer to 15 s.
                                    If read > 0 Then
                                        Timer1.Stop()
                                        Timer1.Interval = 15000
                                        Timer1.Start()
                                    End If
                                End If
                                System.Windows.Forms.Application.DoEvents()
                                System.Threading.Thread.Sleep(100)
                            Else
                                MsgBox("TCP socket - Disconnected", MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Communication")
                                exitloop = 0
                                Exit For
                            End If
                            ' A timer tick ends the read with exitloop 1.
                            If exitloop = 1 Then
                                Exit For
                            End If
                        Next nlp
                        Timer1.Stop()
                        LogTCPConnect.Label2.Text = (CStr(Incount) + " of " & (insize) & " bytes")
                        LogTCPConnect.Label2.Update()
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        MsgBox("TCP socket - cannot read stream.")
                        client.Close()
                        Stream.Close()
                        Exit Do
                    End If
                Else
                    ' Not connected: an empty address or a zero port ends the exchange at once.
                    If TCPipaddress = "" Or TCPPort = 0 Then
                        Exit Do
                    End If
                    ' Otherwise a dropped link is handled like a timeout, so the code below
                    ' reconnects.
                    exitloop = 1
                End If

                ' Each timeout counts toward three; on the third the loop ends with whatever was
                ' read.
                If exitloop = 1 Then
                    nTimeout = nTimeout + 1
                    If nTimeout = 3 Then
                        Exit Do
                    End If
                    ' Only when part of a reply came in, drain the remainder for up to 2 s, so it
                    ' is not read as the next reply.
                    If Incount <> 0 Then
                        Call TCPStreamClear(2000)    'clear left over
                    End If
                    ' TCPReConnect runs TCPConnect, which replaces Timer1 and changes exitloop.
                    ' With the link up, exitloop is set to 1, which meets the Loop Until exitloop
                    ' <> 0 test, so the exchange returns with the bytes already read. With the
                    ' link down, Exit Do.
                    Call TCPReConnect()
                    If (client.Connected) Then
                        exitloop = 1
                    Else
                        Exit Do
                    End If
                End If
            Catch e As SocketException
                ' A SocketException ends the exchange without closing the link.
                MsgBox("tcp socket error : " & CStr(e.SocketErrorCode) + e.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Communication")
                Exit Do
            Catch ex As Exception
                ' Other exceptions close the link through TCPClose, which also clears
                ' CommPortNumber and closes the form.
                MsgBox("tcp comms error : " & ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Communication")
                Call TCPClose()
                Exit Do
            Finally

            End Try
        Loop Until exitloop <> 0
        Timer1.Stop()
        ' Inbytes keeps indices 0 to Incount. Incount is not clipped to insize first, so a reply
        ' that overshot keeps its extra bytes.
        ReDim Preserve Inbytes(Incount)
    End Sub
    ''' <summary>
    ''' Same connect sequence as TCPConnect, without the separate wakeup send and without pauses
    ''' between polls. Each of up to four attempts sends "i", polls until 41 characters or a
    ''' timeout, and checks for the marker. Success sets ntcpConnect to 4; four failures end the
    ''' loop without closing the client.
    ''' </summary>
    Sub TCPConnectsave(ByVal Server As String, ByVal Port As Integer, ByVal message As String)
        Try
            If client Is Nothing = False Then
                client.Close()
                LogTCPConnect.Label1.Text = "Resetting previous TCP session"
            End If
            vib9000Parent.ToolStripProgressBar1.Value = 0
            vib9000Parent.ToolStripStatusLabel1.Text = ""
            vib9000Parent.ToolStripStatusLabel2.Text = ""
            LogTCPConnect.Show()
            LogTCPConnect.Label1.Text = "TCP started. Connecting to " & Server & " port " & Port
            LogTCPConnect.ProgressBar1.Maximum = 4
            LogTCPConnect.ProgressBar1.Value = 1
            System.Windows.Forms.Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
            client = New TcpClient
            client.Connect(Server, Port)
            LogTCPConnect.Label1.Text = "Connected to " & Server & " port " & Port
            LogTCPConnect.ProgressBar1.Value = 2
            LogTCPConnect.Update()
            Threading.Thread.Sleep(1000)
            Stream = client.GetStream
            Dim Inbytes As [Byte]()
            Dim starts As Integer
            Dim resultstr As String = ""
            Dim ntcpConnect As Integer = 0
            Do
                If Stream.CanWrite Then
                    Dim Outbytes As [Byte]() = System.Text.Encoding.ASCII.GetBytes("i")
                    Stream.Write(Outbytes, 0, Outbytes.Length)
                Else
                    MsgBox("You cannot write data to this stream.")
                    client.Close()
                    Stream.Close()
                    Exit Sub
                End If
                exitloop = 0
                resultstr = ""
                ' A new timer for each attempt: 5 s for the first bytes, then 1 s after each
                ' chunk. It is not stopped after the loop, but OnTimedEvent stops it when it
                ' fires.
                Timer1 = New System.Timers.Timer(5000)
                AddHandler Timer1.Elapsed, AddressOf OnTimedEvent
                Timer1.Start()
                ' This poll loop has no Sleep or DoEvents, so it spins until 41 characters arrive
                ' or the timer sets exitloop.
                Do
                    If Stream.CanRead Then
                        If Stream.DataAvailable = TriState.True Then
                            Inbytes = New [Byte](client.ReceiveBufferSize) {}
                            Dim readans As Short = Stream.read(Inbytes, 0, (client.ReceiveBufferSize))
                            For n As Integer = 0 To readans - 1
                                resultstr &= Chr(Inbytes(n))
                            Next n
                            Timer1.Stop()
                            Timer1.Interval = 1000
                            Timer1.Start()
                        End If
                    Else
                        MsgBox("You cannot read data from this stream.")
                        client.Close()
                        Stream.Close()
                        Exit Sub
                    End If
                    If resultstr.Length >= 41 Then
                        exitloop = 1
                    End If
                Loop Until exitloop = 1
                LogTCPConnect.Label2.Text = resultstr
                LogTCPConnect.Label2.Update()
                starts = InStr(resultstr, "Alrivia", CompareMethod.Text)
                If starts > 0 Then
                    LoggerID = Mid(resultstr, 1, 39)
                    vib9000Parent.ToolStripStatusLabel1.Text = "Connected: TCP (" + Server + ") " + Mid(LoggerID, 1, 16) + " S/N " + Mid(LoggerID, 17, Len(LoggerID) - 17)
                    LogTCPConnect.Label1.Text = "Connected to V9000 serial number: " & Mid(LoggerID, 17, Len(LoggerID) - 17)
                    LogTCPConnect.ProgressBar1.Value = 4
                    LogTCPConnect.ProgressBar1.Update()
                    System.Windows.Forms.Application.DoEvents()
                    CommPortNumber = "TCP"
                    ntcpConnect = 4
                Else
                    ntcpConnect = ntcpConnect + 1
                    LogTCPConnect.Label1.Text = "Attempt " & ntcpConnect & " to connect to logger failed. Retry"
                    LogTCPConnect.Label1.Update()
                    Threading.Thread.Sleep(2000)
                End If
            Loop Until ntcpConnect = 4
            Dim resultstr2 As String = ""
            For n As Integer = 1 To Len(resultstr)
                resultstr2 = resultstr2 & " " & Asc(Mid(resultstr, n, 1))
            Next
            LogTCPConnect.Label2.Text = ""
            LogTCPConnect.Label3.Visible = True
            LogTCPConnect.Button1.Visible = True
        Catch e As ArgumentNullException
            MsgBox("ArgumentNullException: " & e.Message)
        Catch e As SocketException
            ' Only ArgumentNullException and SocketException are caught here; other exceptions
            ' pass to the caller.
            If e.SocketErrorCode = SocketError.TimedOut Then
                MsgBox("Error 10060 : Unable to connect to remote site on IP: " & Server & " Port: " & Port, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            Else
                MsgBox(CStr(e.SocketErrorCode) + "Socket Error: " + e.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, "Remote Connection")
            End If
            LogTCPConnect.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Same exchange as TCPCommssave: drain, send from Outbyte(1), copy the reply byte by byte into
    ''' Inbytes up to insize + 200, and clip Incount to insize. The one difference is the poll loop,
    ''' which neither sleeps nor calls DoEvents, so it checks DataAvailable continuously between
    ''' timer ticks. A full reply leaves exitloop at 2 and a timeout leaves 1.
    ''' </summary>
    Sub TCPComms163(ByVal Outbyte As Object, ByVal Outcount As Object, ByVal insize As Object)
        Dim readbuf As [Byte]()
        Dim nTimeout As Integer = 0
        Dim instream2 As Integer
        Do
            Timer1 = New System.Timers.Timer()
            AddHandler Timer1.Elapsed, AddressOf OnTimedEvent
            Try
                LogTCPConnect.Show()
                LogTCPConnect.Label2.Text = "0 of " & (insize) & " bytes"
                LogTCPConnect.Label2.Update()
                System.Windows.Forms.Application.DoEvents()
                If client.Connected Then
                    ' Drains stale input for 1 s before sending; this leaves exitloop at 1 until
                    ' it is reset below.
                    Call TCPStreamClear(1000)
                    Stream.ReadTimeout = 5000
                    If Stream.CanWrite Then
                        ' Element 0 of Outbyte is not sent; Outcount bytes go out from index 1.
                        Stream.Write(Outbyte, 1, Outcount)
                    Else
                        MsgBox("TCP socket - cannot write to stream.")
                        client.Close()
                        Stream.Close()
                    End If
                    Dim resultstr As String = ""
                    readbuf = New [Byte](client.ReceiveBufferSize) {}
                    exitloop = 0
                    Incount = 0
                    Timer1.Interval = 10000
                    Timer1.Start()

                    Do
                        If Stream.CanRead Then
                            If Stream.DataAvailable = TriState.True Then
                                ''''''keep to the byte x by x or get long replys wrong
                                Dim readans As Short = Stream.read(readbuf, 0, (client.ReceiveBufferSize))
                                For n As Integer = 0 To readans - 1
                                    resultstr &= Chr(readbuf(n))
                                    ' Inbytes must have room up to insize + 200 bytes, otherwise
                                    ' the store throws into the Catch with exitloop at 0, which
                                    ' repeats the exchange.
                                    Inbytes(Incount) = readbuf(n)
                                    Incount = Incount + 1
                                    If Incount >= (insize + 200) Then
                                        Exit For
                                    End If
                                Next n
                                If Incount <= insize Then
                                    LogTCPConnect.Label2.Text = (CStr(Incount) + " of " & (insize) & " bytes")
                                    LogTCPConnect.Label2.Update()
                                End If
                                Timer1.Stop()
                                If insize > 0 Then
                                    If Incount >= insize Then
                                        exitloop = 2 ' the whole reply: the outer loop ends too
                                        Exit Do
                                    End If
                                End If
                                Timer1.Interval = 15000
                                Timer1.Start()
                            End If
                        Else
                            MsgBox("TCP socket - cannot write to stream.")
                            client.Close()
                            Stream.Close()
                        End If
                    Loop Until exitloop = 1
                    If exitloop = 1 Then
                        If Stream.CanWrite Then
                            Dim Outbytes As [Byte]() = System.Text.Encoding.ASCII.GetBytes("")
                            Stream.Write(Outbytes, 0, Outbytes.Length)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' After a timeout the exception triggers a reconnect, at most three times; any
                ' other exception shows its message and repeats while exitloop stays 0.
                If exitloop = 1 Then
                    nTimeout = nTimeout + 1
                    If nTimeout = 3 Then
                        Exit Do
                    End If
                    TCPReConnect()
                Else
                    MsgBox("tcpcomms timeout: " & ex.Message)
                End If
            End Try
            Timer1.Stop()
        Loop Until exitloop <> 0
        ' Example: insize 64 and 80 bytes stored give Incount 64, and Inbytes keeps indices 0 to
        ' 64.
        If Incount > insize Then
            Incount = insize
        End If
        ReDim Preserve Inbytes(Incount)

        LogTCPConnect.Label2.Text = (CStr(Incount) + " of " & (insize) & " bytes")
        LogTCPConnect.Label2.Update()
        System.Windows.Forms.Application.DoEvents()
        ' Discards anything that arrived after the reply, leaving exitloop at 1.
        Call TCPStreamClear(1000)
        LogTCPConnect.Label2.Text = ""
    End Sub
    ''' <summary>
    ''' Drains the stream until one second passes with no data, restarting Timer1 after each read.
    ''' Timer1 must already exist. It is started without a prior Stop, and the loop has no sleep
    ''' between polls. It leaves exitloop at 1, with the timer stopped by OnTimedEvent.
    ''' </summary>
    Sub TCPStreamClear163()
        If Stream.CanRead Then
            exitloop = 0
            Timer1.Interval = 1000
            Timer1.Start()
            '''''' check for misplaced byte 
            Do
                If Stream.DataAvailable = TriState.True Then
                    ' Buffer one byte larger than ReceiveBufferSize, discarded after the read;
                    ' only the count is shown.
                    Dim instreamclr(client.ReceiveBufferSize) As Byte
                    Dim readans As Short = Stream.read(instreamclr, 0, (client.ReceiveBufferSize))
                    LogTCPConnect.Label2.Text = "Cleared " & readans
                    LogTCPConnect.Label2.Update()
                    Timer1.Stop()
                    Timer1.Interval = 1000
                    Timer1.Start()
                End If
            Loop Until exitloop = 1
        End If
    End Sub
End Module
