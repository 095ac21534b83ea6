'Shell: filled by issue 4.
Public Class logRunData

    Private Sub logRunData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Public Sub DataGridDisplayA(ByVal rdata, ByVal roff)
    End Sub

    Public Sub DataGridDisplayB(ByVal rdata, ByVal roff)
    End Sub

    Public Sub TrigBarsDisplayAB(ByVal rdata, ByVal roff, ByVal rlevel, ByVal runits)
    End Sub

    Public Sub ContBarsDisplayAB(ByVal rdata, ByVal roff, ByVal runits)
    End Sub

    Public Sub ContMaxDisplayA(ByVal rdata, ByVal roff, ByVal runits)
    End Sub

    Public Sub ContMaxDisplayB(ByVal rdata, ByVal roff, ByVal runits)
    End Sub
End Class
