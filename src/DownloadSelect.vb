' File > Download Events: which events of the open index (all or the selected rows) and what to
' do with each (print, save .vib, export .csv, print to PDF). Files go to VibFilePath, named
' <folder>\[prefix ]ev<number>. OK starts Multi, which reads these controls and closes this form.
Public Class DownloadSelect

    ' The menu shows this form without setting MdiParent; under Mono a form that gets it only in
    ' its Load keeps a native window that is painted after the form closes, which throws.
    Public Sub New()
        InitializeComponent()
        MdiParent = vib9000Parent
    End Sub

    Private Sub DownloadSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
    End Sub

    ' The folder labels follow VibFilePath each time the form is shown.
    Private Sub DownloadSelect_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then
            Label4.Text = VibFilePath & "\"
            Label5.Text = VibFilePath & "\"
            Label10.Text = VibFilePath & "\"
        End If
    End Sub

    ' MdiParent is set before Show (as File > Open does): a window that gets it only in its Load
    ' keeps, under Mono, a native window that is painted after the window is closed, which throws.
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Multi.MdiParent = vib9000Parent
        Multi.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

End Class
