' Sets the logger's identity text (16 characters, padded with spaces) with the factory command
' FE "n"; the status holds it in bytes 32-47 (255 in byte 32 = none).
Public Class LogIdent

    Private Sub LogIdent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ReadIdent()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim payload(15) As Byte
        Dim i As Integer
        ' PadRight only lengthens, so text over 16 characters is cut because the loop below copies
        ' just the first 16.
        Dim ident As String = TextBox1.Text.PadRight(16)
        For i = 0 To 15
            payload(i) = Asc(Mid(ident, i + 1, 1))
        Next
        ' NumericUpDown3 holds the serial from the last status read, and the logger answers only
        ' its own serial; ReadIdent then shows the identity the logger now holds.
        FactoryReport(FactoryCommand("n"c, NumericUpDown3.Value, payload), "Identity")
        ReadIdent()
    End Sub

    Public Sub ReadIdent()
        Dim i As Integer
        logstatus(0)
        If StatData.Length > 47 Then
            NumericUpDown3.Value = StatData(0) + 256 * StatData(1)
            Label1.Text = "Identity: "
            ' A first byte of 255 leaves the label with no text; otherwise all 16 bytes print,
            ' padding spaces included.
            If StatData(32) <> 255 Then
                For i = 32 To 47
                    Label1.Text = Label1.Text & Chr(StatData(i))
                Next
            End If
        Else
            Label1.Text = "Unable to read logger status"
        End If
    End Sub
End Class
