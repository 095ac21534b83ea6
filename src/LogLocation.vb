' Location name the logger writes into bytes 64-79 of new events:
' "CL" 21 flag name(16) cs (flag 0 = read, 1 = set). Reply "CL" name(16) cs.
Public Class LogLocation

    Public Sub New()
        InitializeComponent()
        ' Made a child of the main window as it is created (Mono closes such windows cleanly).
        MdiParent = vib9000Parent
    End Sub

    Private Sub LogLocation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ' Reads the stored location as the window opens, so the box starts with the logger's
        ' value.
        LocationCommand(0)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        LocationCommand(0)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        LocationCommand(1)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Close()
    End Sub

    Public Sub LocationCommand(ByVal lset As Integer)
        Dim outbytes(21) As Byte
        Dim outlen As Integer = 21
        ' Appending 16 spaces then keeping 16 both pads and truncates: "Yard" becomes "Yard" plus
        ' 12 spaces.
        Dim lname As String = Strings.Left(TextBox1.Text & Space(16), 16)
        outbytes(0) = 0
        outbytes(1) = Asc("C")
        outbytes(2) = Asc("L")
        outbytes(3) = outlen
        ' Flag 0 reads and 1 sets; the box's name is sent either way.
        outbytes(4) = lset
        For i = 1 To 16
            outbytes(4 + i) = Asc(Mid(lname, i, 1))
        Next
        outbytes(outlen) = csumbyte(outbytes, outlen - 1)
        ' The expected 19-byte reply is "CL", 16 name bytes and a checksum.
        comm(CommPortNumber, outbytes, outlen, 19)
        If Incount = 19 Then
            ' A 19-byte reply without the CL header changes nothing on screen and shows no
            ' message.
            If (Inbytes(0) = Asc("C")) And (Inbytes(1) = Asc("L")) Then
                lname = ""
                For i = 2 To 17
                    ' Name bytes sit at 2 to 17; the first 255 or 0 ends the name, so an unset
                    ' location shows as empty.
                    If Inbytes(i) = 255 Or Inbytes(i) = 0 Then Exit For
                    lname = lname & Chr(Inbytes(i))
                Next
                TextBox1.Text = Trim(lname)
                If lset = 1 Then
                    Label2.Text = "Location set"
                Else
                    Label2.Text = "Location read"
                End If
            End If
        Else
            MsgBox("Unable to read location")
        End If
    End Sub
End Class
