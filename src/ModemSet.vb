' Modem alarm phone numbers (Ph. 1-3 of the system log):
' "CM" 53 flag ph1(16) ph2(16) ph3(16) cs (flag 0 = read, 1 = set). Reply "CM" ph1 ph2 ph3 cs.
Public Class ModemSet

    Public Sub New()
        InitializeComponent()
        ' Made a child of the main window as it is created (Mono closes such windows cleanly).
        MdiParent = vib9000Parent
    End Sub

    Private Sub ModemSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ModemCommand(0)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ModemCommand(0)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ModemCommand(1)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Close()
    End Sub

    Public Sub ModemCommand(ByVal mset As Integer)
        ' Indices: 0 is zero, 1-2 "CM", 3 the length 53, 4 the flag, 5-52 three 16-byte numbers,
        ' 53 the checksum.
        Dim outbytes(53) As Byte
        Dim outlen As Integer = 53
        ' The array lets one index p pick the same phone box when building the command and when
        ' filling it from the reply.
        Dim phones() As TextBox = {TextBox1, TextBox2, TextBox3}
        Dim ph As String
        outbytes(0) = 0
        outbytes(1) = Asc("C")
        outbytes(2) = Asc("M")
        outbytes(3) = outlen
        outbytes(4) = mset
        For p = 0 To 2
            ph = Strings.Left(phones(p).Text & Space(16), 16)
            For i = 1 To 16
                ' Phone p's character i lands at 4 + 16p + i: the second phone's first character
                ' goes to index 21.
                outbytes(4 + 16 * p + i) = Asc(Mid(ph, i, 1))
            Next
        Next
        outbytes(outlen) = csumbyte(outbytes, outlen - 1)
        ' A full reply is 51 bytes: "CM", 48 number bytes and a checksum.
        comm(CommPortNumber, outbytes, outlen, 51)
        If Incount = 51 Then
            If (Inbytes(0) = Asc("C")) And (Inbytes(1) = Asc("M")) Then
                For p = 0 To 2
                    ph = ""
                    ' Phone p occupies reply indices 2 + 16p to 17 + 16p, which is 34 to 49 for
                    ' the third; a 255 or 0 ends that number only.
                    For i = 2 + 16 * p To 17 + 16 * p
                        If Inbytes(i) = 255 Or Inbytes(i) = 0 Then Exit For
                        ph = ph & Chr(Inbytes(i))
                    Next
                    ' Trim strips the spaces the set command padded with.
                    phones(p).Text = Trim(ph)
                Next
                If mset = 1 Then
                    Label5.Text = "Modem numbers set"
                Else
                    Label5.Text = "Modem numbers read"
                End If
            End If
        Else
            MsgBox("Unable to read modem settings")
        End If
    End Sub
End Class
