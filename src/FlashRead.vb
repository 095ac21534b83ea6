' Reads raw flash with the F4 command (commblock) and shows it in hex, 16 bytes a line.
Public Class FlashRead

    Public Sub New()
        InitializeComponent()
        ' Made a child of the main window as it is created (Mono closes such windows cleanly).
        MdiParent = vib9000Parent
    End Sub

    Private Sub FlashRead_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim outbytes(8) As Byte
        Dim outlen As Integer = 8
        Dim faddr As Long
        Dim fblocks As Integer = NumericUpDown1.Value
        Dim dump As New System.Text.StringBuilder
        Dim fline As String
        faddr = Val("&H" & TextBox1.Text & "&")
        outbytes(0) = 0
        outbytes(1) = 70 ' F
        outbytes(2) = 52 ' 4
        outbytes(3) = (faddr >> 24) And 255 'chip
        outbytes(4) = (faddr >> 16) And 255
        outbytes(5) = (faddr >> 8) And 255
        outbytes(6) = faddr And 255
        outbytes(7) = fblocks
        outbytes(outlen) = csumbyte(outbytes, outlen - 1)
        commblock(CommPortNumber, outbytes, outlen, fblocks * 1024)
        If Incount <> 8 + fblocks * 1024 Then
            MsgBox("Data length incorrect: " & Incount)
            Exit Sub
        End If
        For i = 0 To fblocks * 1024 - 1 Step 16
            fline = Hex(faddr + i).PadLeft(8, "0"c) & ": "
            For j = 0 To 15
                fline = fline & Strings.Right("0" & Hex(Inbytes(7 + i + j)), 2) & " "
            Next
            dump.AppendLine(fline)
        Next
        TextBox2.Text = dump.ToString()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
