' Modem Update: sends a modem update file to the logger's modem in blocks of up to 128 bytes with
' the factory command FE "u" (payload: block number low, high, then the block's bytes); each block
' is confirmed by its echo. Block 0 starts a new update.
Module PSDLModemUtil
    Public Const ModemBlockSize As Integer = 128

    Public Sub PSDLModemUpdate()
        Dim OpenFileDialog As New OpenFileDialog
        OpenFileDialog.InitialDirectory = VibFilePath
        OpenFileDialog.Filter = "All files (*.*)|*.*"
        If OpenFileDialog.ShowDialog(vib9000Parent) <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        Dim data() As Byte = System.IO.File.ReadAllBytes(OpenFileDialog.FileName)
        Dim blocks, blk, n, i, serial As Integer
        Dim payload() As Byte

        logstatus(0)
        If StatData.Length < 3 Then
            MsgBox("Unable to read logger status: modem not updated")
            Exit Sub
        End If
        serial = StatData(0) + 256 * StatData(1)
        blocks = Int((data.Length + ModemBlockSize - 1) / ModemBlockSize)
        For blk = 0 To blocks - 1
            n = Math.Min(ModemBlockSize, data.Length - blk * ModemBlockSize)
            ReDim payload(n + 1)
            payload(0) = blk Mod 256
            payload(1) = Int(blk / 256)
            For i = 0 To n - 1
                payload(2 + i) = data(blk * ModemBlockSize + i)
            Next
            DisplayError("Modem update: block " & (blk + 1) & " of " & blocks, 0)
            If Not FactoryCommand("u"c, serial, payload) Then
                DisplayError("Modem update stopped at block " & (blk + 1) & " of " & blocks, 1)
                MsgBox("Modem update stopped: block " & (blk + 1) & " of " & blocks & " not confirmed")
                Exit Sub
            End If
        Next
        DisplayError("Modem update: " & blocks & " blocks sent", 0)
        MsgBox("Modem update sent: " & blocks & " blocks (" & data.Length & " bytes)")
    End Sub
End Module
