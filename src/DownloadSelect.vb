'Shell: filled by issue 5.
Public Class DownloadSelect

    Private Sub DownloadSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub
End Class
