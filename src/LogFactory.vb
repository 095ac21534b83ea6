' Factory commands of the engineering tools (logcalibrate, LogIdent, LogType, logSerial, LogBSN,
' PSDLModemUtil), shaped as BatCalib's: 254, letter, length, serial low, serial high, payload,
' checksum. The length byte counts every byte sent, checksum included.
' The logger answers only a command carrying its own serial number, with the same layout and
' length: the command's first five bytes, the value it now holds in the payload's place, checksum.
' The command is confirmed when that value is the one sent.
Module LogFactory

    Public Function FactoryCommand(ByVal letter As Char, ByVal serial As Integer, ByVal payload() As Byte) As Boolean
        Dim count As Integer
        Dim i As Integer
        count = 6 + payload.Length
        Dim cout(count) As Byte
        cout(0) = 0
        cout(1) = 254
        cout(2) = Asc(letter)
        cout(3) = count
        cout(4) = serial Mod 256
        cout(5) = Int(serial / 256)
        For i = 0 To payload.Length - 1
            cout(6 + i) = payload(i)
        Next
        cout(count) = csumbyte(cout, count - 1)

        comm(CommPortNumber, cout, count, count)

        If Incount < count Then Return False
        If Inbytes(0) <> 254 Or Inbytes(1) <> Asc(letter) Then Return False
        If Inbytes(count - 1) <> csumbyte(Inbytes, count - 2) Then Return False
        For i = 0 To payload.Length - 1
            If Inbytes(5 + i) <> payload(i) Then Return False
        Next
        Return True
    End Function

    ''' <summary>Message for a factory command's result; what = the value set, e.g. "Serial number".</summary>
    Public Sub FactoryReport(ByVal confirmed As Boolean, ByVal what As String)
        If confirmed Then
            MsgBox(what & " set")
        Else
            MsgBox(what & " not confirmed: check the serial number")
        End If
    End Sub
End Module
