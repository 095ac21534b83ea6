''' <summary>
''' Reads and manages the device's system log over the serial link. SysLogCommand sends a
''' checksummed CA command through comm, parses the nine-byte reply and stores the event count in
''' slno, which the view buttons check right after calling it before opening SysLog. Button4 appears
''' only when testmode is 1 and passes 1 as logsyslog's last argument.
''' </summary>
Public Class systemlog
    Dim slno As Integer = 0
    Dim slseqno As Integer = 0
    Private Sub systemlog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = vib9000Parent
        If (testmode = 1) Then
            Button4.Visible = True
        Else
            Button4.Visible = False
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SysLogCommand(0, 0)
        Dim sl_scrn As Integer
        ' A count above 4096 is shown as no events, so it is zeroed and SysLog is not opened.
        If (slno > 4096) Then slno = 0
        If (slno <> 0) Then
            sl_scrn = Int(1 + (slno + 1) / 16)
            SysLog.Show()
            logsyslog(slno + 1, 0, 0)
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        SysLogCommand(0, 0)
        Dim sl_scrn As Integer
        If (slno > 4096) Then slno = 0
        If (slno <> 0) Then
            sl_scrn = Int(1 + (slno + 1) / 16)
            SysLog.Show()
            logsyslog(slno + 1, 0, 1)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        SysLogCommand(1, b4567)
    End Sub
    Private Sub SysLogCommand(ByVal sldel As Object, ByVal slenab As Object)
        Dim outlen As Integer = 6
        Dim outbytes(6) As Byte
        outbytes(0) = 0
        outbytes(1) = &H43 'C
        outbytes(2) = &H41 'A
        outbytes(3) = 6
        outbytes(4) = 0
        ' Byte 4 is a flag byte: b7 when sldel is 1, b0 when slenab is nonzero; byte 5 carries
        ' slenab itself.
        If (sldel = 1) Then outbytes(4) = outbytes(4) Or b7
        If (slenab <> 0) Then outbytes(4) = outbytes(4) Or b0
        outbytes(5) = CByte(slenab)

        outlen = 6
        outbytes(outlen) = csumbyte(outbytes, outlen - 1)
        comm(CommPortNumber, outbytes, outlen, 9)

        ' Only a nine-byte reply echoing C and A is parsed; another header leaves slno unchanged.
        If (Incount = 9) Then
            If ((Inbytes(0) = &H43) And (Inbytes(1) = &H41)) Then
                ' Little-endian 16-bit values, e.g. bytes 6 and 7 of &H10 and &H01 give slno = 16
                ' + 256 = 272.
                slseqno = Inbytes(4) + Inbytes(5) * &H100
                slno = Inbytes(6) + Inbytes(7) * &H100
                If (slno > 4096) Then
                    Label1.Text = "No system Log events"
                Else
                    Label1.Text = slno & " System log Events"
                End If
            End If
        Else
            slno = 0 ' no count read: nothing is opened
            MsgBox("Unable to read system log")
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
