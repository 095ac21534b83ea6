' Location name of one event window. The event window keeps one instance and, while it is
' visible, copies TextBox1 into header bytes 64-79 each time the event window is activated.
Public Class EditLocation

    ''' <summary>The event window that opened this editor; Done activates it before hiding.</summary>
    Public EventWindow As Form

    Private Sub EditLocation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Activated while this form is still visible, so the event window takes the name.
        If EventWindow IsNot Nothing Then EventWindow.Activate()
        Hide()
    End Sub

End Class
