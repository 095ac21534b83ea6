' Start and stop logging: "CO" 5 action cs (action 0 = read, 1 = start, 2 = stop).
' Reply "CO" state cs (state 1 = logging, 0 = standby).
Public Class operate

    Public Sub New()
        InitializeComponent()
        ' Made a child of the main window as it is created (Mono closes such windows cleanly).
        MdiParent = vib9000Parent
    End Sub

    Private Sub operate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        OperateCommand(0)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OperateCommand(1)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OperateCommand(2)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Close()
    End Sub

    Public Sub OperateCommand(ByVal oaction As Integer)
        Dim outbytes(5) As Byte
        Dim outlen As Integer = 5
        outbytes(0) = 0
        outbytes(1) = Asc("C")
        outbytes(2) = Asc("O")
        outbytes(3) = outlen
        outbytes(4) = oaction
        outbytes(outlen) = csumbyte(outbytes, outlen - 1)
        comm(CommPortNumber, outbytes, outlen, 4)
        If Incount = 4 Then
            If (Inbytes(0) = Asc("C")) And (Inbytes(1) = Asc("O")) Then
                If Inbytes(2) = 1 Then
                    Label2.Text = "Logger: Logging"
                Else
                    Label2.Text = "Logger: Standby"
                End If
                Button1.Enabled = (Inbytes(2) <> 1)
                Button2.Enabled = (Inbytes(2) = 1)
            End If
        Else
            MsgBox("Unable to operate logger")
        End If
    End Sub
End Class
