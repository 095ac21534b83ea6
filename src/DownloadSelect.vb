' File > Download Events: which events of the open index (all or the selected rows) and what to
' do with each (print, save .vib, export .csv, print to PDF). Files go to VibFilePath, named
' <folder>\[prefix ]ev<number>. OK starts Multi, which reads these controls and closes this form.
Public Class DownloadSelect

    Private Sub DownloadSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MdiParent = vib9000Parent
        Label4.Text = VibFilePath & "\"
        Label5.Text = VibFilePath & "\"
        Label10.Text = VibFilePath & "\"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Multi.Show()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub
End Class
