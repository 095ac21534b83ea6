' Programme V9000: sends a firmware file (Intel HEX text) to the logger's boot loader over the
' serial port, one record at a time: the text of one line of the file followed by the sum of its
' bytes mod 256. The boot loader answers each record with "B2" and that sum byte; a record without
' the "B2" reply stops the transfer.
Public Class bootload

    Private Sub bootload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim OpenFileDialog As New OpenFileDialog
        OpenFileDialog.InitialDirectory = VibFilePath
        OpenFileDialog.Filter = "hex files (*.hex)|*.hex|All files (*.*)|*.*"
        If OpenFileDialog.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        Label1.Text = "Firmware file: " & System.IO.Path.GetFileName(OpenFileDialog.FileName)
        Programme(OpenFileDialog.FileName)
    End Sub

    Public Sub Programme(ByVal FileName As String)
        Dim records As New List(Of String)
        Dim recbytes() As Byte
        Dim rec, i As Integer
        For Each line As String In System.IO.File.ReadAllLines(FileName)
            If line.Trim() <> "" Then records.Add(line.Trim())
        Next
        ProgressBar1.Maximum = records.Count
        ProgressBar1.Value = 0
        rec = 0
        Try
            Using com1 As System.IO.Ports.SerialPort = My.Computer.Ports.OpenSerialPort(CommPortNumber, CommPortBaud)
                com1.DataBits = 8
                com1.StopBits = IO.Ports.StopBits.Two
                com1.Parity = IO.Ports.Parity.None
                For rec = 0 To records.Count - 1
                    ReDim recbytes(records(rec).Length + 1)
                    For i = 1 To records(rec).Length
                        recbytes(i) = Asc(Mid(records(rec), i, 1))
                    Next
                    recbytes(records(rec).Length + 1) = csumbyte(recbytes, records(rec).Length)
                    commboot(CommPortNumber, recbytes, records(rec).Length + 1, com1)
                    If Incount < 2 OrElse Inbytes(0) <> 66 OrElse Inbytes(1) <> 50 Then
                        Label2.Text = "No reply at record " & (rec + 1) & " of " & records.Count
                        MsgBox("No reply from the boot loader at record " & (rec + 1) & " of " & records.Count & ": programming stopped")
                        Exit Sub
                    End If
                    ProgressBar1.Value = rec + 1
                    Label2.Text = "Record " & (rec + 1) & " of " & records.Count
                    Label2.Update()
                    ProgressBar1.Update()
                Next
            End Using
        Catch ex As Exception
            MsgBox(ex.Message & " Unable to programme the logger on " & CommPortNumber)
            Exit Sub
        End Try
        MsgBox("Programming complete: " & records.Count & " records sent")
    End Sub
End Class
