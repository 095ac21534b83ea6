'Shell: filled by issue 4.
Public Class status

    Private Sub status_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Public Sub gpsadd()
    End Sub
End Class
