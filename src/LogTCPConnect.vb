'Shell: filled by issue 3.
Public Class LogTCPConnect

    Private Sub LogTCPConnect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Public Sub ResetTimerout()
    End Sub
End Class
