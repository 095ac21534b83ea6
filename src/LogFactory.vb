' Factory commands of the engineering tools (logcalibrate, LogIdent, LogType, logSerial, LogBSN,
' PSDLModemUtil), shaped as BatCalib's: 254, letter, length, serial low, serial high, payload,
' checksum. The length byte counts every byte sent, checksum included.
' The reply has the same layout and length, with the serial number the logger holds in bytes 3-4;
' the logger applies the command only when the serial numbers match, so a confirmed reply echoes
' the command's serial and payload.
Module LogFactory
    Public Const FactoryDone As Integer = 0
    Public Const FactoryRefused As Integer = 1 'serial number does not match the logger
    Public Const FactoryNoReply As Integer = 2

    Public Function FactoryCommand(ByVal letter As Char, ByVal serial As Integer, ByVal payload() As Byte) As Integer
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

        If Incount < count Then Return FactoryNoReply
        If Inbytes(0) <> 254 Or Inbytes(1) <> Asc(letter) Then Return FactoryNoReply
        If Inbytes(count - 1) <> csumbyte(Inbytes, count - 2) Then Return FactoryNoReply
        If Inbytes(3) <> cout(4) Or Inbytes(4) <> cout(5) Then Return FactoryRefused
        For i = 0 To payload.Length - 1
            If Inbytes(5 + i) <> payload(i) Then Return FactoryNoReply
        Next
        Return FactoryDone
    End Function

    ''' <summary>Message for a factory command's result; what = the value set, e.g. "Serial number".</summary>
    Public Sub FactoryReport(ByVal result As Integer, ByVal what As String)
        Select Case result
            Case FactoryDone
                MsgBox(what & " set")
            Case FactoryRefused
                MsgBox("Serial number does not match the logger: " & what & " not set")
            Case Else
                MsgBox(what & " not confirmed")
        End Select
    End Sub
End Module
