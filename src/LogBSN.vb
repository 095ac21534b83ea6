' Sets the board serial number (BSN) of the logger's MPU, status bytes 20-21, with the factory
' command FE "b" (payload: BSN low, high).
Public Class LogBSN

    Private Sub LogBSN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ReadBSN()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim payload(1) As Byte
        payload(0) = NumericUpDown1.Value Mod 256
        payload(1) = Int(NumericUpDown1.Value / 256)
        FactoryReport(FactoryCommand("b"c, NumericUpDown3.Value, payload), "Board serial number")
        ReadBSN()
    End Sub

    Public Sub ReadBSN()
        logstatus(0)
        If StatData.Length > 21 Then
            NumericUpDown3.Value = StatData(0) + 256 * StatData(1)
            Label1.Text = "Board serial number: " & StatData(20) + 256 * StatData(21)
        Else
            Label1.Text = "Unable to read logger status"
        End If
    End Sub
End Class
