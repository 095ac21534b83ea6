' Restart the logger: "CR" 4 0 cs. Reply "CR" result cs (result 0 = restarting).
Public Class LogRestart

    Public Sub New()
        InitializeComponent()
        ' Made a child of the main window as it is created (Mono closes such windows cleanly).
        MdiParent = vib9000Parent
    End Sub

    Private Sub LogRestart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim outbytes(4) As Byte
        Dim outlen As Integer = 4
        outbytes(0) = 0
        outbytes(1) = Asc("C")
        outbytes(2) = Asc("R")
        outbytes(3) = outlen
        outbytes(outlen) = csumbyte(outbytes, outlen - 1)
        comm(CommPortNumber, outbytes, outlen, 4)
        If Incount = 4 Then
            If (Inbytes(0) = Asc("C")) And (Inbytes(1) = Asc("R")) Then
                If Inbytes(2) = 0 Then
                    Label2.Text = "Logger restarted"
                Else
                    Label2.Text = "Restart refused: " & Inbytes(2)
                End If
            End If
        Else
            MsgBox("Restart not confirmed")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
