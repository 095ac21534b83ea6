' Sets the logger type (status byte 14) with the factory command FE "t" (payload: the type).
Public Class LogType

    Private Sub LogType_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ReadType()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim payload(0) As Byte
        ' The type goes as one payload byte, and the logger confirms it by echoing the value it
        ' now holds.
        payload(0) = NumericUpDown1.Value
        FactoryReport(FactoryCommand("t"c, NumericUpDown3.Value, payload), "Logger type")
        ReadType()
    End Sub

    Public Sub ReadType()
        logstatus(0)
        ' Byte 14 must exist; otherwise the serial box keeps its earlier value.
        If StatData.Length > 14 Then
            ' Bytes 0 and 1 are the serial, low byte first: 57 and 48 give 57 + 12288 = 12345.
            NumericUpDown3.Value = StatData(0) + 256 * StatData(1)
            Label1.Text = "Logger type: " & StatData(14)
        Else
            Label1.Text = "Unable to read logger status"
        End If
    End Sub
End Class
