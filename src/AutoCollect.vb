Module AutoCollect

    Dim DataBytes() As Byte ' for event data or index data
    Dim FileBytes() As Byte ' for although bytes read from file and written to file
    ''' <summary>
    ''' A .NET Thread can only be started once, so Collect makes a new one for each run.
    ''' </summary>
    Public CollectThread As New System.Threading.Thread(AddressOf CollectDataThread)
    Sub Collect()
        ' The connect form looks for a serial logger afresh, so it is shown only when no link is open
        ' (as the Logger menus do); an open TCP link is kept.
        If CommPortNumber = "" Then logconnect.Show()
        If CommPortNumber = "" Then Exit Sub
        CollectThread = New System.Threading.Thread(AddressOf CollectDataThread)
        CollectThread.IsBackground = True
        CollectThread.Start()
    End Sub

    Sub CollectDataThread()
        CollectData.Label1.Text = "Check for New Events"
        CollectData.Label1.Update()
        CollectData.Show()
        Dim nextindex As Integer = 0 ' set to one if a new index is created
        logstatus(0)
        ' A status that could not be read (the link lost) leaves StatData two bytes long.
        If StatData.Length < 3 Then Exit Sub
        Dim statsn As Integer
        Dim statindex As Integer
        Dim statva As Integer
        ' Status fields are little-endian byte pairs. For example, bytes 16 and 2 give 528.
        statsn = (StatData(0)) + (256 * StatData(1))
        statindex = (StatData(2)) + (256 * StatData(3))
        statva = (StatData(4)) + (256 * StatData(5))
        Dim indexoffset As Integer = 0
        Dim qfolder As String
        ' Each serial number and va pair gets its own folder holding status.ind, index.ind and the
        ' ev files.
        qfolder = Util1.DataVaultPath & "vault\sn" & statsn & "\va" & statva & "\"
        If My.Computer.FileSystem.FileExists(qfolder & "status.ind") Then
            DataReadThread(qfolder & "status.ind")
            ' Only the index bytes are compared, because serial and va are already part of the
            ' folder path.
            If Not (statindex = ((FileBytes(2)) + (256 * (FileBytes(3))))) Then
                indexoffset = (FileBytes(2)) + (256 * (FileBytes(3)))
                nextindex = 1
            End If
        Else
            My.Computer.FileSystem.CreateDirectory(qfolder)
            nextindex = 1
        End If
        If nextindex = 1 Then
            CollectData.Label1.Text = "New Index"
            CollectData.Label1.Update()
            ' A failed download saves nothing, and status.ind keeps the old index, so the next run
            ' tries again.
            If Not logIndexThread() Then Exit Sub
            ' Read index file and log up to max data block
            My.Computer.FileSystem.CreateDirectory(qfolder)
            DataSaveThread(qfolder & "index.ind")

            Dim qfiledata(0 To DataBytes.Length) As Byte
            For i As Integer = 0 To DataBytes.Length - 1
                qfiledata(i) = DataBytes(i)
            Next
            Dim qoffset As Integer
            qoffset = indexoffset * 64
            Dim qterrec As Integer
            Dim qcount As Integer = 0
            ' qrecord is numbered 1 to 64, and element 0 is never used.
            Dim qrecord(0 To 64) As Integer
            Dim qrec As Integer
            Dim qerr As Integer = 0
            For qrec = indexoffset To statindex
                qcount = 0
                ' Row 0 is not checked, but the offset still moves past its 64 bytes to stay
                ' aligned.
                If qrec = 0 Then
                    qoffset = qoffset + 64
                Else
                    For qterrec = 1 To 64
                        qrecord(qterrec) = qfiledata(qoffset)
                        qoffset = qoffset + 1
                    Next
                    Dim cs As Byte = 0
                    For i = 1 To 5
                        cs = (cs + qrecord(i)) Mod 256
                    Next
                    ' The sum is reduced mod 256 before it is stored in the Byte, so cs never
                    ' overflows. For example, 200 + 100 gives 44.
                    If Not cs = qrecord(6) Then
                        qcount = 0
                    ElseIf (qrecord(9) And qrecord(10)) = 255 Then
                        qcount = 0
                    ElseIf qrecord(7) = 0 Then
                        qcount = 0
                    Else
                        qcount = 1
                    End If
                End If
                If qcount = 1 Then ' Have new event for this index
                    CollectData.Label1.Text = "Saving New Event " & qrec
                    CollectData.Label1.Update()

                    Dim qaddrcs As Integer = 0
                    Dim qaddrho As Integer = 0
                    Dim qaddrmo As Integer = 0
                    Dim qaddrlo As Integer = 0
                    Dim qblocks As Integer = 0
                    Dim qfirstblockindex As Integer = 0
                    Dim qmaxblocksize As Integer = 24
                    If CommPortNumber = "TCP" Then qmaxblocksize = TCPMaxBlockSize
                    ' Bytes 9 and 10 form a little-endian value, and Int floors it. A value of 266
                    ' gives 1 + 66 = 67 blocks.
                    qblocks = 1 + Int((qrecord(9) + (256 * qrecord(10))) / 4)
                    qaddrcs = qrecord(4)
                    qaddrho = qrecord(3)
                    qaddrmo = qrecord(2)
                    qaddrlo = qrecord(1)
                    If Not LogEventThread(qaddrcs, qaddrho, qaddrmo, qaddrlo, qblocks, qmaxblocksize) Then Exit Sub

                    DataSaveThread(qfolder & "ev" & qrec & ".vib")
                End If
            Next
            ' The logger's status is saved once its index and new events are.
            My.Computer.FileSystem.WriteAllBytes(qfolder & "status.ind", Util1.StatData, False)

        End If
        ' Aborting its own thread raises ThreadAbortException, so nothing after this line runs.
        CollectThread.Abort()


    End Sub
    Sub CollectDataThread2()
        Try
            CollectData.Label1.Text = "Check for New Events"
            CollectData.Label1.Update()
            CollectData.Show()
            Dim nextindex As Integer = 0 ' set to one if a new index is created
            logstatus(0)

            Dim statsn As Integer
            Dim statindex As Integer
            Dim statva As Integer
            statsn = (StatData(0)) + (256 * StatData(1))
            statindex = (StatData(2)) + (256 * StatData(3))
            statva = (StatData(4)) + (256 * StatData(5))
            Dim indexoffset As Integer = 0
            Dim qfolder As String
            qfolder = Util1.DataVaultPath & "vault\sn" & statsn & "\va" & statva & "\"
            If My.Computer.FileSystem.FileExists(qfolder & "status.ind") Then
                DataReadThread(qfolder & "status.ind")
                If Not (statindex = ((FileBytes(2)) + (256 * (FileBytes(3))))) Then
                    indexoffset = (FileBytes(2)) + (256 * (FileBytes(3)))
                    My.Computer.FileSystem.WriteAllBytes(qfolder & "status.ind", Util1.StatData, False)
                    nextindex = 1
                End If
            Else
                My.Computer.FileSystem.CreateDirectory(qfolder)
                ' A new folder starts with stored index 0, so the row loop begins at row 1.
                StatData(2) = 0
                StatData(3) = 0
                My.Computer.FileSystem.WriteAllBytes(qfolder & "status.ind", Util1.StatData, False)
                ReDim DataBytes(0 To 63)
                For i = 0 To 63
                    DataBytes(i) = 0
                Next
                DataSaveThread(qfolder & "index.ind")
                nextindex = 1
            End If

            If nextindex = 1 Then
                CollectData.Label1.Text = "New Event"
                CollectData.Label1.Update()
                DataReadThread(qfolder & "index.ind")
                Dim qrow As Integer = indexoffset + 1

                Do ' step through rows in index file at start of new index or row or previous event read, exit this loop when done
                    ' grab next row in index file, save git as Inbytes and check for erased record or overflow record
                    logIndexRecordThread(qrow) ' saves data in Inbytes
                    ' create record 
                    Dim qrecord(0 To 64) As Integer
                    ' A reply of any other length ends this run, so the row is read again next time.
                    If Inbytes.Length - 1 = 69 Then ' good reply
                        For i = 1 To 64
                            qrecord(i) = Inbytes(i + 3)
                        Next
                    Else
                        Exit Do
                    End If
                    ' print and date check current record
                    Dim bytes(0 To 64) As Object
                    For i = 1 To 64
                        bytes(i) = qrecord(i)
                    Next
                    visbyte(bytes, 64)
                    Dim qterrec As Integer
                    Dim qcount As Integer = 0
                    Dim qerr As Integer = 0
                    Dim cs As Byte = 0
                    For i = 1 To 5
                        cs = (cs + qrecord(i)) Mod 256
                    Next
                    If Not cs = qrecord(6) Then
                        qcount = 0
                    ElseIf (qrecord(9) And qrecord(10)) = 255 Then
                        qcount = 0
                    ElseIf qrecord(7) = 0 Then
                        qcount = 0
                    Else
                        qcount = 1
                    End If
                    If qcount = 1 Then ' Have new event for this index
                        CollectData.Label1.Text = "Saving New Event " & qrow
                        CollectData.Label1.Update()

                        Dim qaddrcs As Integer = 0
                        Dim qaddrho As Integer = 0
                        Dim qaddrmo As Integer = 0
                        Dim qaddrlo As Integer = 0
                        Dim qblocks As Integer = 0
                        Dim qfirstblockindex As Integer = 0
                        Dim qmaxblocksize As Integer = 24
                        If CommPortNumber = "TCP" Then qmaxblocksize = TCPMaxBlockSize
                        qblocks = 1 + Int((qrecord(9) + (256 * qrecord(10))) / 4)
                        qaddrcs = qrecord(4)
                        qaddrho = qrecord(3)
                        qaddrmo = qrecord(2)
                        qaddrlo = qrecord(1)
                        If Not LogEventThread(qaddrcs, qaddrho, qaddrmo, qaddrlo, qblocks, qmaxblocksize) Then Exit Do
                        DataSaveThread(qfolder & "ev" & qrow & ".vib")
                    End If
                    CollectData.Label1.Text = "Updating Event Index " & qrow
                    CollectData.Label1.Update()
                    DataReadThread(qfolder & "index.ind")
                    MsgBox("fb " & FileBytes.Length)
                    ' index.ind is rewritten as its old contents plus this row's 64 bytes, so the
                    ' file grows by 64 bytes for each row handled.
                    ReDim DataBytes(0 To FileBytes.Length - 1 + 64)
                    For i = 0 To FileBytes.Length - 1
                        DataBytes(i) = FileBytes(i)
                    Next
                    Dim qindex As Integer = 1
                    For j = FileBytes.Length To FileBytes.Length + 63
                        DataBytes(j) = qrecord(qindex)
                        qindex = qindex + 1
                    Next
                    MsgBox("DB " & DataBytes.Length)
                    DataSaveThread(qfolder & "index.ind")

                    ' The row just handled is saved in status.ind after every row. When the
                    ' logger's index differs on the next run, collection resumes at this row plus
                    ' one.
                    StatData(2) = qrow Mod 256
                    StatData(3) = Int(qrow / 256)
                    My.Computer.FileSystem.WriteAllBytes(qfolder & "status.ind", Util1.StatData, False)
                    ' The loop exits once the logger's row is reached, or passed when its index has
                    ' wrapped, after the row has been handled and saved.
                    If qrow >= statindex Then Exit Do
                    If qrow = 5 Then Exit Do
                    qrow = qrow + 1
                Loop
            End If
            CollectData.Close()
        Catch ex As Exception
            CollectData.Close()
            MsgBox("Stop: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Downloads an event into DataBytes; False when it could not be read whole.
    ''' </summary>
    Function LogEventThread(ByVal addrcs As Object, ByVal addrho As Object, ByVal addrmo As Object, ByVal addrlo As Object, ByVal blocks As Object, ByVal maxblocksize As Object) As Boolean

        Dim outbuffer(0 To 8) As Byte
        Dim qstart As Integer = 0
        Dim firstblock As Integer = 0
        Dim trynext As Integer = 0
        Dim nblocks As Integer = 0
        Dim n As Integer
        Do
            If firstblock >= blocks Then Exit Do
            ' At most maxblocksize blocks are requested at a time: 24 over serial, TCPMaxBlockSize
            ' over TCP.
            If blocks - firstblock >= maxblocksize Then
                n = maxblocksize
            Else
                n = blocks - firstblock
            End If
            nblocks = nblocks + 1
            Dim length As Integer = 8
            outbuffer(1) = 70
            outbuffer(2) = 52
            outbuffer(3) = addrcs
            outbuffer(4) = addrho
            outbuffer(5) = addrmo
            outbuffer(6) = addrlo
            outbuffer(7) = n
            ' csumbyte is called after bytes 1 to 7 are filled, so it must stay the last
            ' assignment.
            outbuffer(8) = csumbyte(outbuffer, length - 1)
            commblock(CommPortNumber, outbuffer, length, n * 1024)
            ' A good reply is 8 bytes plus 1024 per block, and its data starts at Inbytes(7).
            If Not Incount = 8 + (n * 1024) Then
                If Not Incount = 0 Then MsgBox("Data length incorrect: " & Util1.Incount)
                ' trynext counts consecutive bad replies and is reset after a good one. After 4
                ' the loop ends and the download has failed.
                trynext = trynext + 1
                If trynext = 4 Then Exit Do
            Else
                ReDim Preserve DataBytes(0 To qstart + Incount - 8)
                For i = 0 To Incount - 8
                    DataBytes(qstart + i) = Inbytes(i + 7)
                Next
                qstart = qstart + Incount - 8
                firstblock = firstblock + n
                If firstblock = blocks Then Exit Do
                trynext = 0
                ' A 1024-byte block is 4 mo steps, and mo carries into ho past 255. lo and cs
                ' never change here.
                addrmo = addrmo + (4 * n)
                If addrmo >= 256 Then
                    addrmo = addrmo Mod 256
                    addrho = addrho + 1
                End If

            End If
        Loop
        Return Not trynext = 4
    End Function
    ''' <summary>
    ''' Downloads the index rows from the first event's block to the last event's into DataBytes,
    ''' each row at row * 64; False when the download failed.
    ''' </summary>
    Function logIndexThread() As Boolean
        Dim outbuffer(0 To 8) As Byte
        Try
            Dim guideindexrow As Integer = 128 ' start at first row after boot records
            Dim nblocks As Integer
            nblocks = 4
            If CommPortNumber = "TCP" Then nblocks = TCPMaxBlockSize
            Dim nrows As Integer
            ' A 1024-byte block holds 16 rows of 64 bytes.
            nrows = nblocks * 16

            Dim rowsperblock As Integer
            rowsperblock = guideindexrow / nblocks


            Dim blockcount As Integer = 0
            Dim qstart As Integer = 0
            Dim qaddrcs As Integer = 0
            Dim qaddrho As Integer = 0
            Dim qaddrmo As Integer = 0
            Dim qaddrlo As Integer = 0
            Dim lastindexrow As Integer
            Dim tlastindexrow As Integer
            lastindexrow = (StatData(2)) + (256 * (StatData(3)))
            tlastindexrow = (StatData(18)) + (256 * (StatData(19)))
            ' The logger's index rows wrap. When the first event's row is above the last event's
            ' row, 2047 is added so that the difference still counts forward.
            If tlastindexrow > lastindexrow Then lastindexrow = lastindexrow + 2047
            Dim nrowsremaining As Integer
            ' Each request covers nrows rows. Serial example: tlastindexrow 100, lastindexrow 300
            ' and nrows 64 give 1 + Int(300 / 64) - Int(100 / 64) = 4 requests, starting at block
            ' Int(100 / 64) = 1, which is row 64.
            nrowsremaining = 1 + Int(lastindexrow / nrows) - Int(tlastindexrow / nrows)
            blockcount = Int(tlastindexrow / nrows)
            qstart = blockcount * nrows
            qaddrlo = 0
            ' One mo step is 4 rows of 64 bytes and one ho step is 1024 rows, so row 64 gives mo
            ' 16 and ho 0.
            qaddrmo = Int(qstart / 4) Mod 256
            qaddrho = Int(qstart / 1024) Mod 256
            qaddrcs = 0

            ' Rows before the first block read are left zero.
            ReDim DataBytes(0 To qstart * 64 - 1)
            Dim nextindexrow As Integer = qstart * 64
            Dim n As Integer
            Dim firstblock As Integer = 0
            Dim trynext As Integer = 0
            Dim indexpass As Integer = 1
            Do
                n = 8
                outbuffer(1) = 70
                outbuffer(2) = 52
                outbuffer(3) = qaddrcs
                outbuffer(4) = qaddrho
                outbuffer(5) = qaddrmo
                outbuffer(6) = qaddrlo
                outbuffer(7) = nblocks
                outbuffer(8) = csumbyte(outbuffer, n - 1)
                commblock(CommPortNumber, outbuffer, n, nblocks * 1024)
                If Not Incount = 8 + (nblocks * 1024) Then
                    If Not Incount = 0 Then MsgBox("Data length incorrect: " & Util1.Incount)
                    trynext = trynext + 1
                    If trynext = 4 Then Exit Do
                Else
                    ' nextindexrow is a byte offset into DataBytes, not a row number.
                    ReDim Preserve DataBytes(0 To nextindexrow + Incount - 8)
                    For i = 0 To Incount - 8
                        DataBytes(nextindexrow + i) = Inbytes(i + 7)
                    Next
                    nextindexrow = nextindexrow + Incount - 8
                    trynext = 0

                    firstblock = firstblock + 1
                    If firstblock = nrowsremaining Then Exit Do
                    blockcount = blockcount + 1
                    ' Over serial, rowsperblock is 128 / 4 = 32 requests of 64 rows each. The
                    ' address therefore returns to zero after 32 * 64 = 2048 rows, which matches
                    ' the wrap handled above.
                    If blockcount = rowsperblock Then
                        qaddrcs = 0
                        qaddrho = 0
                        qaddrmo = 0
                        qaddrlo = 0
                        blockcount = 0
                        qstart = 0
                    Else
                        qaddrmo = qaddrmo + (4 * nblocks)
                        If qaddrmo >= 256 Then
                            qaddrmo = qaddrmo Mod 256
                            qaddrho = qaddrho + 1
                        End If
                    End If
                End If
            Loop
            CollectData.Label1.Text = "Index read " & nextindexrow
            CollectData.Label1.Update()
            If Not trynext = 4 Then
                Return True
            End If
        Catch
            MsgBox("Logger not connected/index row overflow")
        End Try

    End Function
    Sub logIndexRecordThread(ByVal rec)
        Dim outbuffer(0 To 8) As Byte
        Try
            Dim length As Integer = 6
            outbuffer(1) = 67  ' read index row
            outbuffer(2) = 56
            outbuffer(3) = 6
            ' Unlike the status fields, the row number is sent high byte first.
            outbuffer(4) = Int(rec / 256)
            outbuffer(5) = rec Mod 256
            outbuffer(6) = csumbyte(outbuffer, length - 1)
            comm(CommPortNumber, outbuffer, length, 69)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' DataBytes is shared by every routine here, so each save writes whatever the last download or
    ''' copy left in it. The file is overwritten, not appended.
    ''' </summary>
    Sub DataSaveThread(ByVal ThreadFilename)
        ' Threadfilename Is a string With the sn, va And the eventfile name.
        My.Computer.FileSystem.WriteAllBytes(ThreadFilename, DataBytes, False)
    End Sub

    ''' <summary>
    ''' FileBytes is replaced with the whole file, and callers read fields from it right after.
    ''' </summary>
    Sub DataReadThread(ByVal ThreadFilename)
        ' Threadfilename Is a string With the sn, va And the eventfile name.
        FileBytes = My.Computer.FileSystem.ReadAllBytes(ThreadFilename)
    End Sub

End Module
