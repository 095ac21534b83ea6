' On loading, the form becomes an MDI child of the default vib9000Parent instance.
Imports Microsoft.Win32

Public Class CollectData
    Private Sub CollectData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MdiParent = My.Forms.vib9000Parent
    End Sub
End Class
