' Sets the logger's serial number with the factory command FE "s" (payload: new serial low, high);
' the status holds it in bytes 0-1.
Public Class logSerial

    Private Sub logSerial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ReadSerial()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim payload(1) As Byte
        payload(0) = NumericUpDown1.Value Mod 256
        payload(1) = Int(NumericUpDown1.Value / 256)
        FactoryReport(FactoryCommand("s"c, NumericUpDown3.Value, payload), "Serial number")
        ReadSerial()
    End Sub

    Public Sub ReadSerial()
        logstatus(0)
        If StatData.Length > 2 Then
            NumericUpDown3.Value = StatData(0) + 256 * StatData(1)
            Label1.Text = "Serial number: " & NumericUpDown3.Value
        Else
            Label1.Text = "Unable to read logger status"
        End If
    End Sub
End Class
