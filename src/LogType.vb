' Sets the logger type, the options byte of the status (byte 6: channel A, B, air overpressure,
' VDV, modem, GPS as Echan reads them), with the factory command FE "t".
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
        payload(0) = b0
        If CheckBox1.Checked Then payload(0) = payload(0) Or b1
        If CheckBox2.Checked Then payload(0) = payload(0) Or b2
        If CheckBox3.Checked Then payload(0) = payload(0) Or b4
        If CheckBox4.Checked Then payload(0) = payload(0) Or b5
        If CheckBox5.Checked Then payload(0) = payload(0) Or b6
        FactoryReport(FactoryCommand("t"c, NumericUpDown3.Value, payload), "Logger type")
        ReadType()
    End Sub

    Public Sub ReadType()
        logstatus(0)
        If StatData.Length > 6 Then
            NumericUpDown3.Value = StatData(0) + 256 * StatData(1)
            Label1.Text = "Logger type: " & Echan(StatData(6))
            CheckBox1.Checked = (StatData(6) And b1) <> 0
            CheckBox2.Checked = (StatData(6) And b2) <> 0
            CheckBox3.Checked = (StatData(6) And b4) <> 0
            CheckBox4.Checked = (StatData(6) And b5) <> 0
            CheckBox5.Checked = (StatData(6) And b6) <> 0
        Else
            Label1.Text = "Unable to read logger status"
        End If
    End Sub
End Class
