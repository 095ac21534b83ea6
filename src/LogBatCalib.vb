''' <summary>
''' Sends a battery calibration command built from the serial number on the form and two byte
''' values, then reports the device's reply. Each of three buttons calls BatCalib with different
''' values. After comm returns, BatCalib reads the reply from the shared Incount and Inbytes.
''' </summary>
Public Class LogBatCalib

    Private Sub LogBatCalib_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = vib9000Parent
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Button1, Button3 and Button4 differ only in which argument is 128: neither, mbat or bat.
        BatCalib(0, 0)
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        BatCalib(0, 128)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        BatCalib(128, 0)
    End Sub

    Public Sub BatCalib(ByVal bat, ByVal mbat)
        Dim cout(8) As Byte
        Dim count, serial As Integer
        Dim mystr, mystr2 As String

        count = 8

        cout(0) = 0
        cout(1) = 254
        cout(2) = 118
        cout(3) = 8
        serial = NumericUpDown3.Value
        ' The serial number goes low byte first, so 1000 gives cout(4) = 232 and cout(5) = 3.
        cout(4) = serial Mod 256
        cout(5) = Int(serial / 256)
        cout(6) = bat
        cout(7) = mbat
        ' This byte is set last, after every byte csumbyte is handed up to index 7.
        cout(8) = csumbyte(cout, count - 1)

        comm(CommPortNumber, cout, count, 15)

        ' The reply length picks the message format: 11 bytes for one battery, 15 for logger and
        ' modem, and any other count gives the failure message.
        If Incount = 11 Then
            ' Bytes 0 and 1 must match cout(1) and cout(2) of the command. Otherwise no message is
            ' shown at all.
            If Inbytes(0) = 254 And Inbytes(1) = 118 Then
                mystr = "Battery Calibration Set" & Chr(13)
                mystr = mystr & Chr(13) & "Reading: " & Inbytes(5) & " " & Inbytes(6)
                mystr = mystr & Chr(13) & "Offset: previous " & _
                        Inbytes(4) & " new " & Inbytes(7)
                MsgBox(mystr)
            End If
        ElseIf Incount = 15 Then
            If Inbytes(0) = 254 And Inbytes(1) = 118 Then
                mystr2 = "" & "Logger Battery Reading: " & Inbytes(5) & " " & Inbytes(6)
                If Inbytes(2) <> 128 Then ' 128 = No modifications
                    mystr2 = mystr2 & Chr(13) & "Logger Battery Calibration Set"
                    mystr2 = mystr2 & Chr(13) & "Offset: previous " & _
                            Inbytes(4) & " new " & Inbytes(7)
                End If
                mystr2 = mystr2 & Chr(13)
                mystr2 = mystr2 & Chr(13) & "Modem Battery Reading: " & Inbytes(9) & " " & Inbytes(10)
                If Inbytes(3) <> 128 Then ' 128 = No modifications
                    mystr2 = mystr2 & Chr(13) & "Modem Battery Calibration Set"
                    mystr2 = mystr2 & Chr(13) & "Offset: previous " & _
                            Inbytes(8) & " new " & Inbytes(11)
                End If
                MsgBox(mystr2)
            End If
        Else
            MsgBox("Calibration not confirmed")
        End If
    End Sub

End Class
