' Sets the calibration due date (month, year) with the factory command FE "d"; the status holds
' it in bytes 16 (month) and 17 (year - 2000).
Public Class logcalibrate

    ''' <summary>
    ''' Reads the status as soon as the form opens, so NumericUpDown3 holds the serial number that
    ''' the factory command must carry.
    ''' </summary>
    Private Sub logcalibrate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ReadCalibrate()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim payload(1) As Byte
        payload(0) = NumericUpDown1.Value
        ' Sends the year as an offset from 2000: 2027 becomes 27, the form in which the status
        ' keeps it in byte 17.
        payload(1) = NumericUpDown2.Value - 2000
        FactoryReport(FactoryCommand("d"c, NumericUpDown3.Value, payload), "Calibration date")
        ReadCalibrate()
    End Sub

    Public Sub ReadCalibrate()
        logstatus(0)
        If StatData.Length > 17 Then
            NumericUpDown3.Value = StatData(0) + 256 * StatData(1)
            ' The year byte is padded to two digits: month 6 and year 7 give 6/2007.
            Label1.Text = "Calibration due: " & StatData(16) & "/20" & Format(StatData(17), "00")
        Else
            Label1.Text = "Unable to read logger status"
        End If
    End Sub
End Class
