'Shell: filled by issue 6.
Public Class FreqChart

    Private Sub FreqChart_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Public Sub kbut(ByVal k)
    End Sub

    Public Sub evload(ByVal evdata, ByVal totincount, ByVal evchan, ByVal evmode)
    End Sub

    Public Sub printpreview()
    End Sub

    Public Sub printout()
    End Sub

    Public Sub printpdf()
    End Sub
End Class
