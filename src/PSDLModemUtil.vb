'Shell: filled by issue 7.
Module PSDLModemUtil
    Public Sub PSDLModemUpdate()
    End Sub
End Module
