'Shell: filled by issue 5.
Public Class EditLocation

    Private Sub EditLocation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub
End Class
