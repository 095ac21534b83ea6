'Shell: filled by issue 3.
Public Class RemConSel

    Private Sub RemConSel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub
End Class
