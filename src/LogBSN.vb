' Sets the board serial number (BSN) of the logger's MPU with the factory command FE "b"
' (payload: BSN low, high).
Public Class LogBSN

    Private Sub LogBSN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        logstatus(0)
        If StatData.Length > 2 Then
            NumericUpDown3.Value = StatData(0) + 256 * StatData(1)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim payload(1) As Byte
        Dim result As Integer
        payload(0) = NumericUpDown1.Value Mod 256
        payload(1) = Int(NumericUpDown1.Value / 256)
        result = FactoryCommand("b"c, NumericUpDown3.Value, payload)
        If result = FactoryDone Then Label1.Text = "Board serial number: " & NumericUpDown1.Value
        FactoryReport(result, "Board serial number")
    End Sub
End Class
