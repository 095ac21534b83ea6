Imports Microsoft.Win32

Public Class CollectData
    Public Sub New()
        InitializeComponent()
        ' Under Mono a form made an MDI child only in Load leaves a stray top-level window, whose
        ' paint after Close throws and ends the program: the parent is set before the window exists.
        MdiParent = My.Forms.vib9000Parent
    End Sub

    Private Sub CollectData_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sets the main window as MDI parent so this form opens inside it.
        MdiParent = My.Forms.vib9000Parent
    End Sub
End Class
