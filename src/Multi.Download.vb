' Downloads event data from a device over a serial link in chunks and then scans the downloaded
' records for peak vector magnitudes. LogEventLoad repeatedly sends an 8-byte request through
' commblock, reads the reply from the shared Incount and Inbytes, appends each payload to EvData
' and finally copies everything into Eventdata. EvResCalc reads Eventdata, so it needs a completed
' download first. It takes the channel layout from the first 256 header bytes and stores its
' results in ResAmax and ResBmax.
Partial Public Class Multi
    Inherits System.Windows.Forms.Form

    Private Sub LogEventLoad(addrcs, addrho, addrmo, addrlo, blocks, blocksize, maxblocksize)

        Dim SndBuf(8) As Byte

        Dim rep As Integer
        Dim BlocksDone As Integer = 0
        Dim RetryCount As Integer = 0
        Dim BlocksTried As Integer = 0
        Dim CommOK As Boolean
        Dim blocksizenow As Integer
        Dim tempcount As Integer

        ' Restarts the write position, so each download builds EvData from index 0.
        TotInCount = 0
        ProgressBar2.Maximum = blocks
        ProgressBar2.Value = BlocksDone
        ProgressBar2.Update()

        Do
            If BlocksDone >= blocks Then Exit Do
            ' Cancel stops the download; MultiEvents then stops too.
            If DlCancel = 1 Then Exit Do
            ' Each request asks for at most maxblocksize blocks. For example, blocks = 10 and
            ' maxblocksize = 4 give requests of 4, 4 and 2.
            If (blocks - BlocksDone) >= maxblocksize Then
                blocksizenow = maxblocksize
            Else
                blocksizenow = (blocks - BlocksDone)
            End If

            BlocksTried += 1
            ' The packet fills SndBuf(1..8), and index 0 is not sent. Byte 8 comes from csumbyte,
            ' given the buffer and the count 7.
            rep = 8
            SndBuf(1) = &H46
            SndBuf(2) = &H34
            SndBuf(3) = addrcs
            SndBuf(4) = addrho
            SndBuf(5) = addrmo
            SndBuf(6) = addrlo
            SndBuf(7) = blocksizenow
            SndBuf(8) = csumbyte(SndBuf, rep - 1)

            commblock(CommPortNumber, SndBuf, rep, blocksizenow * 1024)
            ' A reply counts as good only if it holds 8 bytes plus 1024 per requested block. A
            ' longer reply raises a warning but is still used.
            CommOK = (Incount >= (8 + blocksizenow * 1024))
            If CommOK Then
                If (Incount <> (8 + blocksizenow * 1024)) Then MsgBox("Data length incorrect: " & Incount)
                ReDim Preserve EvData(TotInCount + Incount - 8)
                For tempcount = 0 To Incount - 8
                    EvData(TotInCount + tempcount) = Inbytes(tempcount + 7)
                Next
                TotInCount += (Incount - 8)
                BlocksDone += blocksizenow
                ProgressBar2.Maximum = blocks
                ProgressBar2.Value = BlocksDone
                ProgressBar2.Update()
                If BlocksDone = blocks Then
                    Exit Do

                End If
                ' RetryCount is cleared only on success, so four failures in a row end the
                ' download.
                RetryCount = 0
                ' One block moves the middle address byte by 4, since 4 × 256 = 1024 bytes. For
                ' example, addrmo = 252 with 2 blocks gives 260, which becomes 4 with a carry into
                ' addrho.
                addrmo += (4 * blocksizenow)
                If addrmo >= 256 Then
                    addrmo = (addrmo Mod 256)
                    addrho += 1
                End If
            Else
                RetryCount += 1
                If RetryCount = 4 Then Exit Do
            End If
        Loop
        ' Eventdata ends up with TotInCount + 1 elements, indexed 0 to TotInCount.
        ReDim Eventdata(TotInCount)
        For tempcount = 0 To TotInCount
            Eventdata(tempcount) = EvData(tempcount)
        Next

    End Sub

    Private Sub EvResCalc()
        Dim k, rdb, Channels, Records As Integer
        Dim x As Single
        Dim Evlocal(256) As Byte
        Dim tempcount, addr As Integer
        ' The header is the first 256 bytes, so Eventdata must hold at least that many.
        For tempcount = 0 To 255
            Evlocal(tempcount) = Eventdata(tempcount)

        Next
        Channels = EChanCount(Evlocal(6))

        ' Header bytes 32 and 33 give a little-endian count of 256-byte blocks; the header block
        ' is dropped, then split by 2 bytes per channel, whole records only. Example: 5 blocks and
        ' 3 channels give 1024 \ 6 = 170 records.
        Records = ((Evlocal(32) + Evlocal(33) * 256 - 1) * 256) \ (2 * Channels)
        addr = 256
        ResAmax = 0
        ResBmax = 0
        For k = 0 To (Records - 1)
            ' The bytes 80 02 at the start of a record end the scan before the computed record
            ' count is reached.
            If Eventdata(addr) = &H80 And Eventdata(addr + 1) = &H2 Then
                MsgBox("Unexpected end marker at record " & k, MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2)
                Exit Sub
            End If
            ' Two big-endian bytes become a signed 16-bit value. For example, FF FE gives (65534 +
            ' 32768) Mod 65536 − 32768 = −2.
            rdb = ((Eventdata(addr) * 256 + Eventdata(addr + 1) + 32768) Mod 65536) - 32768
            x = rdb * rdb
            rdb = ((Eventdata(addr + 2) * 256 + Eventdata(addr + 3) + 32768) Mod 65536) - 32768
            x = x + rdb * rdb
            rdb = ((Eventdata(addr + 4) * 256 + Eventdata(addr + 5) + 32768) Mod 65536) - 32768
            x = x + rdb * rdb
            ' The magnitude is the square root of the summed squares, with the fraction dropped.
            x = Int(Math.Sqrt(x))
            If x > ResAmax Then ResAmax = x
            addr = addr + 6
            ' Only these two flag patterns add a second 6-byte triple to each record.
            If ((Evlocal(6) And b4567) = b47) Or ((Evlocal(6) And b4567) = b457) Then
                rdb = ((Eventdata(addr) * 256 + Eventdata(addr + 1) + 32768) Mod 65536) - 32768
                x = rdb * rdb
                rdb = ((Eventdata(addr + 2) * 256 + Eventdata(addr + 3) + 32768) Mod 65536) - 32768
                x = x + rdb * rdb
                rdb = ((Eventdata(addr + 4) * 256 + Eventdata(addr + 5) + 32768) Mod 65536) - 32768
                x = x + rdb * rdb
                x = Int(Math.Sqrt(x))
                If x > ResBmax Then ResBmax = x
                addr = addr + 6
            End If
            ' Each of these flags adds a 2-byte field that is skipped without being read.
            If (Evlocal(6) And b2) = b2 Then
                addr += 2

            End If
            If (Evlocal(6) And b3) = b3 Then
                addr += 2

            End If
        Next k
    End Sub


End Class
