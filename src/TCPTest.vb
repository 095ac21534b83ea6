''' <summary>
''' Test form for the TCP link: Button1 connects to the address and port stored in My.Settings,
''' Button2 sends one short checksummed frame through TCPComms, and Button3 or closing the form
''' calls TCPClose; on load it becomes an MDI child of vib9000Parent.
''' </summary>
Public Class TCPTest

    Private Sub TCPTest_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TCPClose()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim myip As String = "203.0.113.10"
        Dim myport As Integer = 19560
        ' The literal address and port above are replaced at once, so only the stored settings
        ' decide the target.
        myip = My.Settings.TCPipaddress
        myport = My.Settings.TCPPort
        TCPConnect(myip, myport, "i")
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim outlen As Integer = 1
        Dim outbytes(4) As Byte
        outbytes(0) = 0
        outbytes(1) = &H69 'TEST COMMAND
        outlen = 3

        outbytes(1) = &H43 'C
        outbytes(2) = &H32 '2
        outbytes(3) = csumbyte(outbytes, outlen - 1)
        ' ReDim without Preserve gives a fresh zeroed 401-byte receive buffer before the exchange.
        ReDim Inbytes(400)
        TCPComms(outbytes, outlen, 0)
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        TCPClose()
    End Sub

    Private Sub TCPTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = vib9000Parent
    End Sub
End Class
