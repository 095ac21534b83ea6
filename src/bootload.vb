'Shell: filled by issue 7.
Public Class bootload

    Private Sub bootload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub
End Class
