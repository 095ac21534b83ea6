#Region " LogTime"
' Set logger time to PC time
' 5/18/13
Public Class LogTime

    ''' <summary>
    ''' Attaches the form to vib9000Parent as an MDI child and reads the logger's clock at once, so
    ''' opening the form already talks to the serial port.
    ''' </summary>
    Private Sub LogTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        ReadTime()

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Outcount As Integer
        Dim outbytes() As Byte
        Dim MyDateTime As DateTime


        Outcount = 10
        ' ReDim with upper bound 10 makes eleven bytes, indices 0 to 10: a leading 0, the "C1"
        ' command, seven time fields, and the checksum in slot 10.
        ReDim outbytes(10) ' command CCMS
        outbytes(0) = 0
        outbytes(1) = Asc("C")
        outbytes(2) = Asc("1")
        MyDateTime = DateTime.Now

        outbytes(3) = DecimaltoBCD(MyDateTime.Second)
        outbytes(4) = DecimaltoBCD(MyDateTime.Minute)
        outbytes(5) = DecimaltoBCD(MyDateTime.Hour)
        ' .NET numbers Sunday as 0 and Saturday as 6, so Sunday becomes 7.
        outbytes(6) = DecimaltoBCD((MyDateTime.DayOfWeek + 6) Mod 7 + 1) ' Send 1=Monday....
        outbytes(7) = DecimaltoBCD(MyDateTime.Day)
        outbytes(8) = DecimaltoBCD(MyDateTime.Month)
        ' Subtracting 2000 gives a two-digit value from 0 to 99 only for years 2000 through 2099;
        ' for example, 2013 gives 13.
        outbytes(9) = DecimaltoBCD(MyDateTime.Year - 2000)
        Outcount = 10
        outbytes(Outcount) = csumbyte(outbytes, Outcount - 1)
        comm(CommPortNumber, outbytes, Outcount, 10)
        ' The reply counts as a success only when exactly ten bytes came back. A ten-byte reply
        ' without the "C1" echo leaves the label unchanged and shows no message.
        If Incount = 10 Then

            If (Inbytes(0) = Asc("C")) And (Inbytes(1) = Asc("1")) Then
                Label2.Text = "Logger time: "
                ' The label is built as weekday from byte 5, then bytes 6/7/8 as the date, then
                ' bytes 4:3:2 as the time, so byte 2 is shown last.
                Label2.Text = Label2.Text & DayofWeek(Inbytes(5)) & " "
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(6)) & "/"
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(7)) & "/"
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(8)) & " "
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(4)) & ":"
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(3)) & ":"
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(2)) & " "
            End If
        Else
            MsgBox("Unable to set time")
        End If


    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ReadTime()
    End Sub
    ''' <summary>
    ''' Public and shared by the load handler and Button3, it sends a five-byte frame whose fourth
    ''' byte is 255 instead of time fields. It then decodes the same ten-byte reply layout as
    ''' Button1_Click.
    ''' </summary>
    Public Sub ReadTime()
        Dim Outcount As Integer
        Dim outbytes() As Byte
        Dim temp As Byte


        Outcount = 4
        ReDim outbytes(4) ' command CCMS
        outbytes(0) = 0
        outbytes(1) = Asc("C")
        outbytes(2) = Asc("1")
        outbytes(3) = 255
        outbytes(Outcount) = csumbyte(outbytes, Outcount - 1)
        comm(CommPortNumber, outbytes, Outcount, 10)
        If Incount = 10 Then

            If (Inbytes(0) = Asc("C")) And (Inbytes(1) = Asc("1")) Then
                Label2.Text = "Logger time: "
                Label2.Text = Label2.Text & DayofWeek(Inbytes(5)) & " "
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(6)) & "/"
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(7)) & "/"
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(8)) & " "
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(4)) & ":"
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(3)) & ":"
                Label2.Text = Label2.Text & BCDtoDecimal(Inbytes(2)) & " "
            End If
        Else
            MsgBox("Unable to read time")
        End If


    End Sub
End Class
#End Region
