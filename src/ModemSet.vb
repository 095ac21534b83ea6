'Shell: filled by issue 4.
Public Class ModemSet

    Private Sub ModemSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub
End Class
